/*
 * Stores the strings for one tool as public string properties that start empty, layered on
 * MCToolLocaleBase, with no logic of its own.
 */
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolExportDrawingsDirLocale : MCToolLocaleBase
{
    public string CONFIG_OUTPUT_FOLDER_TITLE { get; set; } = string.Empty;
    public string CONFIG_SELECTED_DRAWINGS_FOLDER_TITLE { get; set; } = string.Empty;
    public string CONFIG_OUTPUT_PDF_FILE_NAME_CODE_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_ALL_SHEETS_ONEDOCUMET_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_EXTENSION_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_EXTENSION_PDF_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_EXTENSION_DXF_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_EXTENSION_DWG_OPT_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// The three COLUMN_TITLE properties are plain strings. Renaming one changes the public member,
    /// and every reader must then use the new name.
    /// </summary>
    public string IS_TO_EXPORT_COLUMN_TITLE { get; set; } = string.Empty;
    public string FILE_PATH_COLUMN_TITLE { get; set; } = string.Empty;
    public string FILENAME_COLUMN_TITLE { get; set; } = string.Empty;
    public string START_EXPORTING_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string DONE_EXPORTING_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    /// <summary>
    /// Each FAILED_ message is an independent value, and none falls back to another when left
    /// empty.
    /// </summary>
    public string FAILED_TO_OPEN_DRAWING_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string FAILED_TO_SAVE_PDF_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
    public string FAILED_TO_SAVE_CAD_FILE_CONSOLE_MESSAGE { get; set; } = string.Empty;
}
