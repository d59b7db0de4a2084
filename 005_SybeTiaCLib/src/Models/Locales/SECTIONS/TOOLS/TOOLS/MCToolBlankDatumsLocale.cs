/*
 * Holds the text for the blank datums tool: an invalid-selection message, one title for each
 * selectable kind of reference geometry, sketch and curve, and captions for the select-all and
 * unselect-all shortcuts. Each key starts empty and sits beside TITLE and START_EXECUTION_BUTTON
 * inherited from MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolBlankDatumsLocale() : MCToolLocaleBase()
    {
        public string INVALID_SELECTION { get; set; } = string.Empty;

        public string SELECT_ORIGINS_TITLE { get; set; } = string.Empty;
        public string SELECT_PLANES_TITLE { get; set; } = string.Empty;
        public string SELECT_AXES_TITLE { get; set; } = string.Empty;
        public string SELECT_POINTS_TITLE { get; set; } = string.Empty;
        public string SELECT_COORDINATE_SYSTEM_TITLE { get; set; } = string.Empty;

        public string SELECT_2D_SKETCHES_TITLE { get; set; } = string.Empty;
        public string SELECT_3D_SKETCHES_TITLE { get; set; } = string.Empty;
        public string SELECT_CURVE_THRU_POINTS_TITLE { get; set; } = string.Empty;
        public string SELECT_COMPOSITE_CURVE_TITLE { get; set; } = string.Empty;
        public string SELECT_HELIX_SPIRAL_TITLE { get; set; } = string.Empty;

        public string SHORTCUTS_SELECT_ALL_TITLE { get; set; } = string.Empty;
        public string SHORTCUTS_UNSELECT_ALL_TITLE { get; set; } = string.Empty;
        
    }
}
