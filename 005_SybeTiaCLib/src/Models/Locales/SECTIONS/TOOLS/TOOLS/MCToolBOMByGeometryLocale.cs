/*
 * Holds the text for the BOM-by-geometry tool: two setting labels, then progress and error
 * messages for checking the selected view, inserting the BOM table, grouping geometry, joining
 * rows, inserting the final table and cleaning up. Every key starts empty, and TITLE and
 * START_EXECUTION_BUTTON come from MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolBOMByGeometryLocale() : MCToolLocaleBase()
    {
        /// <summary>
        /// Only the two CONFIG_ keys label settings; the rest are messages, all stored as plain
        /// strings with no formatting applied here.
        /// </summary>
        public string CONFIG_QUANTITY_COLUMN_HEADER_TITLE { get; set; } = string.Empty;
        public string CONFIG_BOM_TEMPLATE_TITLE { get; set; } = string.Empty;

        public string SELECT_ONY_THE_VIEW_ERROR_MESSAGE { get; set; } = string.Empty;
        public string VERIFYING_SELECTED_VIEW_REFERENCED_DOCUMENT_MESSAGE { get; set; } = string.Empty;
        public string VIEW_REFERENCED_DOCUMENT_ISNT_ASSEMBLY_ERROR_MESSAGE { get; set; } = string.Empty;
        public string INSERTING_ORIGINAL_BOM_TABLE_MESSAGE { get; set; } = string.Empty;
        public string FAILURE_INSERTING_ORIGINAL_BOM_TABLE_MESSAGE { get;  private set; } = string.Empty;
        public string QUANTITY_COLUMN_NAME_WERENT_FOUND_ERROR_MESSAGE { get; set; } = string.Empty;
        public string SAVE_ASSEMBLY_AS_PART_FAIL_MESSAGE { get; set; } = string.Empty;
        public string GROUPING_GEOMETRY_MESSAGE { get; set; } = string.Empty;
        public string WELDMENT_FEATURE_INSERTION_FAIL_ERROR_MESSAGE { get; set; } = string.Empty;
        public string GEOMETRY_GROUPS_CALCULATION_FAIL_MESSAGE { get; set; } = string.Empty;
        public string JOINING_ROWS_ACCORDING_TO_GROUPS_MESSAGE { get; set; } = string.Empty;
        public string BODY_ROW_NOT_FOUND_ERROR_MESSAGE { get; set; } = string.Empty;
        public string INSERTING_FINAL_TABLE_MESSAGE { get; set; } = string.Empty;
        public string CLEANING_USELESS_DATA_MESSAGE { get; set; } = string.Empty;
    }
}
