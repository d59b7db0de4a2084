/*
 * Holds the configuration captions and console texts for a tool that adds quantity columns to a
 * bill of materials. Every entry is a settable string defaulting to string.Empty, with no logic
 * beyond MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolPartsCountSubAssemblyLocale : MCToolLocaleBase
    {
        //Config
        public string CONFIG_COLUMN_QUANTITY_NAME_TITLE { get; set; } = string.Empty;
        public string CONFIG_ACCUMULATED_QUANTITY_COLUMN_NAME_TITLE { get; set; } = string.Empty;

        //Console
        public string SELECTED_BOM_ERROR_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SELECTED_BOM_SUCCEED_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string SHOWING_COLUMNS_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        public string ADDING_A_NEW_COLUMN_IF_NOT_EXISTS_CONSOLE_MESSAGE {  get; set; } = string.Empty;
        /// <summary>
        /// These insertion texts are separate short strings, so any status line combining them is
        /// put together by the code that reads them.
        /// </summary>
        public string SUCCESSFULLY_INSERTED_TITLE { get; set; } = string.Empty;
        public string INSERTING_ACCUMULATED_COLUMN { get; set; } = string.Empty;
        public string INSERTED_TITLE { get; set; } = string.Empty;
        public string INSERTION_FINISHED_CONSOLE_MESSAGE {  get; set; } = string.Empty;
    }
}
