/*
 * Holds an output folder caption and console texts for a tool that splits a drawing into files,
 * each a settable string defaulting to string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSplitDrawingLocale : MCToolLocaleBase
    {
        public string CONFIG_OUTPUT_FOLDER_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// Each failure stage, from a missing folder to a canceled run, has its own console text.
        /// </summary>
        public string FOLDER_DOESNT_EXIST_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string COPYING_FILE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SAVING_DRAWING_FILE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string OPENING_DRAWING_FILE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string CREATING_DRAWING_FILE_SUCCESS_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string OPERATION_CANCELED_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
    }
}
