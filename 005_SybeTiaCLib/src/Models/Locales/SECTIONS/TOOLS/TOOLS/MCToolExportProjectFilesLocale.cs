/*
 * Defines the strings for one tool as public string properties that start empty, adding only data
 * to MCToolLocaleBase. The System import supplies the Obsolete attribute on three column titles.
 * Those properties still compile and hold values like the rest, but code that reads or sets them
 * gets a compiler warning.
 */
using System;
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolExportProjectFilesLocale : MCToolLocaleBase
{
    /// <summary>
    /// The prefix and the suffix each have a title and a separate ENABLED title. Nothing here pairs
    /// the two or enables anything; they are only text.
    /// </summary>
    public string CONFIG_PREFIX_TITLE { get; set; } = string.Empty;
    public string CONFIG_PREFIX_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_OVERWRITE_FILES_ON_SAVE_TITLE { get; set; } = string.Empty;
    public string CONFIG_SUFIX_TITLE { get; set; } = string.Empty;
    public string CONFIG_SUFIX_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_NO_INSTANCE_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_SAVE_IGES_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_SAVE_PARASOLID_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_SAVE_STEP_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_SAVE_JPEG_ENABLED_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// The view type heading is followed by nine SUGGESTION titles, one per view name. The class
    /// stores no chosen view, so it does not limit a choice to these.
    /// </summary>
    public string CONFIG_JPEG_VIEW_TYPE_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_BACK_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_BOTTOM_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_DIMETRIC_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_FRONT_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_ISOMETRIC_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_LEFT_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_RIGHT_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_TOP_TITLE { get; set; } = string.Empty;
    public string CONFIG_JPEG_VIEW_TYPE_SUGGESTION_TRIMETRIC_TITLE { get; set; } = string.Empty;
    public string CONFIG_SAVE_EDRAWING_ENABLED_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_PATH_TITLE { get; set; } = string.Empty;
    public string CONFIG_COORDINATE_SYSTEM_TITLE { get; set; } = string.Empty;
    public string CONFIG_COORDINATE_SYSTEM_PART_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_COORDINATE_SYSTEM_ASSEMBLY_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_OUTPUT_FILE_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_DATE_ON_REV_ENABLED_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// The three LIST_ titles, FILES_TO_EXPORT_TITLE and DETETED_FILES_STATUS_COUNT_TITLE are
    /// separate strings. The class counts and filters nothing; it only stores the text.
    /// </summary>
    public string FILES_TO_EXPORT_TITLE { get; set; } = string.Empty;
    public string DETETED_FILES_STATUS_COUNT_TITLE { get; set; } = string.Empty;
    public string LIST_SELECTED_FILES_TITLE { get; set; } = string.Empty;
    public string LIST_VISIBLE_FILES_TITLE { get; set; } = string.Empty;
    public string LIST_ALL_FILES_TITLE { get; set; } = string.Empty;
    public string OPEN_COLUMN_TITLE { get; set; } = string.Empty;

    /// <summary>
    /// Marking the property obsolete leaves it in the class with its empty default. Removing it
    /// would break any code that still names it, while keeping it only costs warnings.
    /// </summary>
    [Obsolete("After 2025 SP2, isn't needed")]
    public string CURRENT_NAME_COLUMN_TITLE { get; set; } = string.Empty;

    public string FULLNAME_COLUMN_TITLE { get; set; } = string.Empty;
    public string TITLE_COLUMN_TITLE { get; set; } = string.Empty;
    public string CONFIGURATION_COLUMN_TITLE { get; set; } = string.Empty;

    [Obsolete("After 2025 SP2, isn't needed")]
    public string REVISION_COLUMN_TITLE { get; set; } = string.Empty;

    [Obsolete("After 2025 SP2, isn't needed")]
    public string FINAL_NAME_COLUMN_TITLE { get; set; } = string.Empty;

    public string INSTANCE_COLUMN_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// From here down, the CONSOLE_MESSAGE strings are stored as assigned, with no formatting or
    /// fallback, so an empty value shows as empty text.
    /// </summary>
    public string NO_SELECTED_PART_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string CREATING_EDRAWINGS_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string CREATING_JPEG_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string CREATING_STEP_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string CREATING_IGES_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string CREATING_PARASOLID_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string CREATING_COORDENATE_SYSTEM_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string INIT_EXPORTING_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string NO_DETECTED_COMPONENTS_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string SELECTED_COMPONENT_IDENTIFYING_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string PROJECT_NEVER_SAVED_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
}
