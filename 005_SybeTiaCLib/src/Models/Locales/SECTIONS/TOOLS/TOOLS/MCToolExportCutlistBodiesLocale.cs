/*
 * Gathers the strings for another tool as public, settable string properties that default to an
 * empty string, so a missing value yields empty text rather than a null reference. It adds no
 * behavior to MCToolLocaleBase; the properties only carry data in and out.
 */
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolExportCutlistBodiesLocale : MCToolLocaleBase
{
    public string CONFIG_OUTPUT_FOLDER_PATH_TITLE { get; set; } = string.Empty;

    /// <summary>
    /// The five NAME_CODE_TITLE properties form one group by name only. Each is a separate string
    /// and may be set or left empty on its own.
    /// </summary>
    public string CONFIG_DWG_SHEETMETAL_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_SHEETMETAL_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_WELDMENT_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_SOLIDBODY_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_PART_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;

    public string CONFIG_EXPORT_STEP_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_DWG_ENABLED_TITLE { get; set; } = string.Empty;

    /// <summary>
    /// The three AP option titles are declared before their heading, CONFIG_STEP_SAVE_FORMAT_TITLE;
    /// only their names tie them to it.
    /// </summary>
    public string CONFIG_STEP_SAVE_FORMAT_AP214_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_SAVE_FORMAT_AP203_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_SAVE_FORMAT_AP242_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_STEP_SAVE_FORMAT_TITLE { get; set; } = string.Empty;

    public string CONFIG_EXPORT_STEP_EXTENSION_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_STEP_EXTENSION_STP_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_STEP_EXTENSION_STEP_OPT_TITLE { get; set; } = string.Empty;

    public string CONFIG_EXPORT_DWG_EXTENSION_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_DWG_EXTENSION_DWG_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_DWG_EXTENSION_DXF_OPT_TITLE { get; set; } = string.Empty;

    /// <summary>
    /// Nothing in the class keeps a SINGLEFILE title in step with its per-file counterpart, so
    /// changing one leaves the other as it was.
    /// </summary>
    public string CONFIG_PDF_SHEETMETAL_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_PDF_SHEETMETAL_SINGLEFILE_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_PDF_SHEETMETAL_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_PDF_SHEETMETAL_SINGLEFILE_TITLE { get; set; } = string.Empty;
    public string CONFIG_PDF_DRAWING_TEMPLATE_PATH_TITLE { get; set; } = string.Empty;

    public string CONFIG_CUTLIST_FOLDER_NAME_TO_PROPERTY_NAME_TITLE { get; set; } = string.Empty;

    public string PROCESSING_BODY_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string PDF_EXPORT_TARGET_PREPARED_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string MERGED_PDF_CREATED_CONSOLE_MESSAGE { get; set; } = string.Empty;

    /// <summary>
    /// The class does no formatting: a message like this one is stored and returned exactly as
    /// assigned.
    /// </summary>
    public string PROGRESS_X_OF_Y_COMPLETED_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string INVALID_ROOT_NODE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string INVALID_COMPONENT_REFERENCE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string INVALID_BODY_REFERENCE_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string STARTING_TREE_PROCESS_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string NO_EXPORT_FORMAT_SELECTED_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string EXPORTING_PART_STEP_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string EXPORTING_STEP_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string EXPORTING_DWG_DXF_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string EXPORT_FINISHED_CONSOLE_MESSAGE { get; set; } = string.Empty;
}
