/*
 * Holds the texts for a STEP export tool. These are captions for a format setting and an extension
 * setting, each with its own option captions, an output path caption and console texts. Every
 * entry is a settable string starting as string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSaveSTEPLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_SAVE_FORMAT_AP214_OPT_TITLE {  get; set; } = string.Empty;
        public string CONFIG_SAVE_FORMAT_AP203_OPT_TITLE {  get; set; } = string.Empty;
        public string CONFIG_SAVE_FORMAT_TITLE {  get; set; } = string.Empty;
        public string CONFIG_FILE_EXTENSION_TITLE { get; set; } = string.Empty;
        public string CONFIG_FILE_EXTENSION_STP_OPT_TITLE {  get; set; } = string.Empty;
        public string CONFIG_FILE_EXTENSION_STEP_OPT_TITLE {  get; set; } = string.Empty;
        public string CONFIG_OUTPUT_FILE_PATH_TITLE {  get; set; } = string.Empty;

        //Console
        public string VERIFYING_FILE_LOCATION_TITLE { get; set; } = string.Empty;
        public string SETTING_SELECTED_FORMAT_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string OPERATION_CANCELED_TITLE {  get; set; } = string.Empty;
        public string PROJECT_WAS_NEVER_SAVED_TITLE {  get; set; } = string.Empty;
    }
}
