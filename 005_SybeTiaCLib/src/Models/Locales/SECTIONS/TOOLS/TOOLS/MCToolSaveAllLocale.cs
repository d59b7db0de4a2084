/*
 * Holds one configuration caption and the console texts for a save-all tool, each a string
 * property starting as string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSaveAllLocale: MCToolLocaleBase
    {
        //Config
        public string CONFIG_SHOW_ERROR_TITLE {  get; set; } = string.Empty;

        //Console
        public string SAVE_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SAVE_SUCCESS_CONSOLE_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// The two count texts are separate strings; no numbers are kept here, so counts come from
        /// the code that shows them.
        /// </summary>
        public string SAVED_DOCUMENTS_COUNT_MESSAGE { get; set; } = string.Empty;
        public string SAVED_ERROR_DOCUMENTS_COUNT_MESSAGE { get; set; } = string.Empty;
        public string SOME_DOCUMENTS_FAILED_WHEN_SAVING { get; set; } = string.Empty;
        public string NO_ERRORS_FOUND_WHEN_SAVING { get; set; } = string.Empty;
    }
}
