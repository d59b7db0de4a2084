/*
 * Holds an output path caption and three console texts for an STL export tool, all string
 * properties defaulting to string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSaveSTLLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_OUTPUT_FILE_PATH_TITLE {  get; set; } = string.Empty;

        //Console
        public string VERIFYING_FILE_LOCATION_TITLE { get; set; } = string.Empty;
        public string OPERATION_CANCELED_TITLE { get; set; } = string.Empty;
        public string PROJECT_WAS_NEVER_SAVED_TITLE { get; set; } = string.Empty;
    }
}
