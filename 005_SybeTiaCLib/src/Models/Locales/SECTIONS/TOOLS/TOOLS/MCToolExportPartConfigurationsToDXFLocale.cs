/*
 * Keeps a set of option titles and one processing message for a tool as public strings, empty
 * until assigned, with no behavior beyond MCToolLocaleBase.
 */
using SybeTia.CLib.Models.Locales;

namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS;

public class MCToolExportPartConfigurationsToDXFLocale : MCToolLocaleBase
{
    public string CONFIG_FLAT_PATTERN_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_INCLUDE_HIDDEN_EDGES_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_BEND_LINES_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_INCLUDE_SKETCHES_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_MERGE_COPLANAR_FACES_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_LIBRARY_FEATURES_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_FORMING_TOOLS_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_BOUNDING_BOX_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_PATH_TITLE { get; set; } = string.Empty;
    /// <summary>
    /// To the compiler, the extension heading and its DWG and DXF option titles are three unrelated
    /// properties, so keep them together when adding a format.
    /// </summary>
    public string CONFIG_EXPORT_EXTENSION_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_EXTENSION_DWG_OPT_TITLE { get; set; } = string.Empty;
    public string CONFIG_EXPORT_EXTENSION_DXF_OPT_TITLE { get; set; } = string.Empty;
    public string PROCESSING_CONFIGURATION_MESSAGE { get; set; } = string.Empty;
}
