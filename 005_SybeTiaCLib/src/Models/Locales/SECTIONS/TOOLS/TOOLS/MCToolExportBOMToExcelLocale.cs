/*
 * Holds the text for one tool as public string properties, each starting as an empty string, on
 * top of what it inherits from MCToolLocaleBase. The class has no methods and no checks. Whatever
 * code fills it decides the values, and nothing here reads them. A property left unassigned reads
 * as an empty string, never null.
 */
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolExportBOMToExcelLocale : MCToolLocaleBase
{
    public string CONFIG_BOM_TEMPLATE_TITLE { get; set; } = string.Empty;
    public string CONFIG_DOCUMENT_CONFIGURATION_TITLE { get; set; } = string.Empty;

    public string BOM_TEMPLATE_INVALID_ERROR_MESSAGE { get; set; } = string.Empty;
    public string DOCUMENT_CONFIGURATION_INVALID_ERROR_MESSAGE { get; set; } = string.Empty;

    public string INSERTING_AUXILIAR_BOM_MESSAGE { get; set; } = string.Empty;
    public string DOCUMENT_PROCESSING_MESSAGE { get; set; } = string.Empty;
    public string ASKING_FOR_OUTPUT_FILE_DESTINY_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string REMOVING_AUXILIAR_BOM_MESSAGE { get; set; } = string.Empty;
    public string CANCELED_WHEN_SAVING_MESSAGE { get; set; } = string.Empty;

    public string CONFIG_INCLUDE_THUMBNAILS_TITLE { get; set; } = string.Empty;
    public string CONFIG_INCLUDE_HIDDEN_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// The type heading and the three _OPT_TITLE properties under it are separate values. Nothing
    /// in the class links an option to its heading, so adding an option means adding a new property
    /// here.
    /// </summary>
    public string CONFIG_BOM_TYPE_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_TYPE_INDENTED_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_TYPE_PARTS_ONLY_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_TYPE_TOP_LEVEL_ONLY_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_INDENTED_NUMBERING_TYPE_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_INDENTED_NUMBERING_TYPE_DETAILED_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_INDENTED_NUMBERING_TYPE_FLAT_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_BOM_INDENTED_NUMBERING_TYPE_NONE_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_INCLUDE_DETAILED_CUTLIST_TITLE { get; set; } = string.Empty;
    public string CONFIG_INCLUDE_DISSOLVE_PART_LEVEL_ROWS_TITLE { get; set; } = string.Empty;
}
