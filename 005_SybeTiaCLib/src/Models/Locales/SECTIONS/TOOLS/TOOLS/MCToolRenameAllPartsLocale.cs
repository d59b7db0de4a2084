/*
 * Holds one configuration caption and console texts for a tool that renames parts, all string
 * properties defaulting to string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolRenameAllPartsLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_PROPERTY_NAME_TITLE { get; set; } = string.Empty;

        //Console
        public string OPEN_FILE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string DOCUMENT_NOT_FOUND_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
        public string DOCUMENT_ALREADY_IN_CACHE_WARNING_CONSOLE_MESSAGE { get; set; } = string.Empty;
        /// <summary>
        /// The two suffix entries on this and the next line form a pair, one for each outcome.
        /// </summary>
        public string SUFIX_ALREADY_AT_DOCUMENT { get; set; } = string.Empty;
        public string SUFIX_ADDED_TO_DOCUMENT { get; set; } = string.Empty;
    }
}
