/*
 * Holds the texts for a tool that sets custom properties: a table title with column captions,
 * console texts and captions for excluded folders and import. Every entry is a settable string
 * initialised to string.Empty. The class adds no behaviour to MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolSetPropertiesLocale: MCToolLocaleBase
    {
        //Config
        public string CUSTOM_PROPERTIES_TITLE { get; set; } = string.Empty;
        public string CUSTOM_PROPERTIES_NAME_COLUMN_TITLE { get; set; } = string.Empty;
        public string CUSTOM_PROPERTIES_TYPE_COLUMN_TITLE { get; set; } = string.Empty;
        public string CUSTOM_PROPERTIES_VALUE_COLUMN_TITLE {  get; set; } = string.Empty;

        //Console
        public string NO_PROERTIES_DEFINED_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string NO_PROPERTIES_FOUND_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string COMPONENT_COLUMN_TITLE { get; set; } = string.Empty;
        public string CONFIG_EXCLUDED_FOLDERS_TITLE { get; set; } = string.Empty;
        public string CONFIG_EXCLUDED_FOLDERS_BUTTON_TITLE { get; set; } = string.Empty;
        public string IMPORT_TITLE { get; set; } = string.Empty;
    }
}
