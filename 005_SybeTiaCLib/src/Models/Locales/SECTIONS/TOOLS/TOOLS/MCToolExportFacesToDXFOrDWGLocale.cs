/*
 * Carries a long run of message strings for one tool, each a public string property initialised to
 * empty so unset entries read as empty text, not null. The class adds only data to
 * MCToolLocaleBase. No member reads, validates or derives from another, and the declaration order
 * carries no meaning the compiler keeps.
 */
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolExportFacesToDXFOrDWGLocale : MCToolLocaleBase
{
    public string CONFIG_DWG_OUTPUT_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_OUTPUT_FOLDER_PATH_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// The DWG and DXF option titles are separate from their heading and from same-named properties
    /// in other locale classes in this namespace. Changing one here leaves the others as they are.
    /// </summary>
    public string CONFIG_EXPORT_DWG_EXTENSION_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_DWG_EXTENSION_DWG_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_DWG_EXTENSION_DXF_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_SINGLEFILE_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_USE_LEGACY_METHOD_MULTIFILE_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// The three lightweight-component messages are distinct properties. The class holds no status
    /// or result, so it never picks among them itself.
    /// </summary>
    public string RESOLVING_LIGHTWEIGHT_COMPONENTS_MESSAGE { get; set; } = string.Empty;
    public string RESOLVED_LIGHTWEIGHT_COMPONENTS_SUCCESS_MESSAGE { get; set; } = string.Empty;
    public string RESOLVE_LIGHTWEIGHT_COMPONENTS_PARTIAL_WARNING_MESSAGE { get; set; } = string.Empty;
    public string PROCESSING_SELECTED_ENTITIES_MESSAGE { get; set; } = string.Empty;
    public string NO_SELECTED_ENTITIES_MESSAGE { get; set; } = string.Empty;
    /// <summary>
    /// The SELECTION_INDEX_ properties share a prefix only. Each is its own string, and the class
    /// inserts no index or other value into them.
    /// </summary>
    public string SELECTION_INDEX_NOT_A_FACE_MESSAGE { get; set; } = string.Empty;
    public string SELECTION_INDEX_FACE_INSTANCE_LOST_MESSAGE { get; set; } = string.Empty;
    public string SELECTION_INDEX_SURFACE_NOT_FOUND_MESSAGE { get; set; } = string.Empty;
    public string SELECTION_INDEX_FACE_NOT_PLANAR_MESSAGE { get; set; } = string.Empty;
    public string SELECTION_INDEX_COMPONENT_NOT_FOUND_MESSAGE { get; set; } = string.Empty;
    public string SELECTION_INDEX_COMPONENT_DOC_INVALID_MESSAGE { get; set; } = string.Empty;
    public string NEW_COMPONENT_TARGET_DETECTED_MESSAGE { get; set; } = string.Empty;
    public string FACE_ADDED_TO_TARGET_MESSAGE { get; set; } = string.Empty;
    public string PROCESSING_SELECTED_FACES_COMPLETED_MESSAGE { get; set; } = string.Empty;
    public string NO_TARGET_COMPONENTS_FOUND_MESSAGE { get; set; } = string.Empty;
    public string TOTAL_TARGET_COMPONENTS_MESSAGE { get; set; } = string.Empty;
    public string PROCESSING_TARGET_MESSAGE { get; set; } = string.Empty;
    public string TARGET_PROCESSING_FINISHED_MESSAGE { get; set; } = string.Empty;
    /// <summary>
    /// Open and close messages are separate properties, as are the success and error variants
    /// below. None is derived from another, so each must be assigned to show non-empty text.
    /// </summary>
    public string OPENING_COMPONENT_DOCUMENT_MESSAGE { get; set; } = string.Empty;
    public string OPEN_COMPONENT_DOCUMENT_ERROR_MESSAGE { get; set; } = string.Empty;
    public string SWITCHING_CONFIGURATION_MESSAGE { get; set; } = string.Empty;
    public string INVALID_TARGET_DOCUMENT_TYPE_MESSAGE { get; set; } = string.Empty;
    public string SELECTING_FACES_FOR_EXPORT_MESSAGE { get; set; } = string.Empty;
    public string NO_BODIES_FOUND_FOR_COMPONENT_MESSAGE { get; set; } = string.Empty;
    public string NO_MATCHED_FACES_FOR_EXPORT_MESSAGE { get; set; } = string.Empty;
    public string CALCULATING_EXPORT_OPTIONS_MESSAGE { get; set; } = string.Empty;
    public string RESOLVING_OUTPUT_PATH_MESSAGE { get; set; } = string.Empty;
    public string CREATING_OUTPUT_FOLDER_MESSAGE { get; set; } = string.Empty;
    public string EXPORTING_COMPONENT_MESSAGE { get; set; } = string.Empty;
    public string EXPORT_COMPONENT_SUCCESS_MESSAGE { get; set; } = string.Empty;
    public string EXPORT_COMPONENT_ERROR_MESSAGE { get; set; } = string.Empty;
    public string CLOSING_COMPONENT_DOCUMENT_MESSAGE { get; set; } = string.Empty;
    public string ACTIVATING_ORIGINAL_DOCUMENT_MESSAGE { get; set; } = string.Empty;
    public string ACTIVATING_ORIGINAL_DOCUMENT_FAILED_MESSAGE { get; set; } = string.Empty;
}
