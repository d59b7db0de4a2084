/*
 * Holds the text for the drawing dimensions numbering tool: labels for its direction and
 * code-format settings and their options, button captions for clearing and applying numbering, and
 * messages for a missing selection, view or dimensions. These come on top of TITLE and
 * START_EXECUTION_BUTTON inherited from MCToolLocaleBase, and every key starts empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
{
    public class MCToolDrawingDimensionsNumberingLocale() : MCToolLocaleBase()
    {
        /// <summary>
        /// Each option title is a separate string with no enum or index tied to it, so matching a
        /// chosen direction or code format to its caption is not done in this class.
        /// </summary>
        public string CONFIG_DIRECTION_TITLE { get; set; } = string.Empty;
        public string CONFIG_DIRECTION_LEFT_TO_RIGHT_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_DIRECTION_LEFT_TO_RIGHT_TOP_TO_BOTTOM_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_DIRECTION_CLOCKWISE_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_DIRECTION_COUNTERCLOCKWISE_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_CODE_FORMAT_TITLE { get; set; } = string.Empty;
        public string CONFIG_CODE_FORMAT_NUMERICSTEP_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_CODE_FORMAT_ALPHAGROUP_OPT_TITLE { get; set; } = string.Empty;
        public string CLEAR_CURRENT_SHEET_NUMBERING_BUTTON_TITLE { get; set; } = string.Empty;
        public string CLEAR_ALL_SHEETS_NUMBERING_BUTTON_TITLE { get; set; } = string.Empty;
        public string CLEAR_SELECTED_VIEW_NUMBERING_BUTTON_TITLE { get; set; } = string.Empty;
        public string CLEAR_SELECTED_DIMENSIONS_BUTTON_TITLE { get; set; } = string.Empty;
        public string APPLY_NUMBERING_FOR_SELECTED_DISPLAY_DIMENSIONS_TITLE { get; set; } = string.Empty;
        public string APPLY_NUMBERING_FOR_ALL_DISPLAY_DIMENSIONS_TITLE { get; set; } = string.Empty;
        public string APPLY_NUMBERING_TO_ALL_IN_SELECTED_VIEW_TITLE { get; set; } = string.Empty;

        public string NO_SELECTED_DIMENSION_DETECTED_MESSAGE { get; set; } = string.Empty;
        public string NO_SELECTED_VIEW_DETECTED_MESSAGE { get; set; } = string.Empty;
        public string NO_DISPLAY_DIMENSIONS_FOUND_IN_THE_VIEW_MESSAGE { get; set; } = string.Empty;
    }
}
