/*
 * Holds one output folder caption and console texts for a tool that saves bodies to parts, each a
 * settable string defaulting to string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSaveBodyToPartLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_OUTPUT_DIR_TITLE {  get; set; } = string.Empty;

        //Console
        public string OBTAINING_BODIES_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string DETECTED_BODIES_COUNT_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        /// <summary>
        /// Saving and selecting failures get separate texts on this and the next line.
        /// </summary>
        public string SAVING_BODY_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SELECTING_BODY_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string FILE_WAS_NEVER_SAVED_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
    }
}
