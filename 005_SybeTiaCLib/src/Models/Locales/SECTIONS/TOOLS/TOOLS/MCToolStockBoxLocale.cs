/*
 * Holds localized strings for a stock box tool on top of MCToolLocaleBase: option titles for a
 * cubic or CILINDRIC stock shape, weight units, per-axis excess values and sketch handling, plus
 * result texts. Each property defaults to an empty string.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    /// <summary>
    /// Represents a localizable resource model used throughout SybeTia Addins.
    /// Provides UI texts, messages, and contextual text used by views or addins.
    /// </summary>
    public class MCToolStockBoxLocale : MCToolLocaleBase
    {
        public string CONFIG_STOCK_SHAPE_TITLE { get; set; } = string.Empty;
        public string CONFIG_STOCK_SHAPE_CUBIC_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_STOCK_SHAPE_CILINDRIC_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_CREATE_SOLID_ENABLED_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// Weight unit title, with kilogram and gram option texts below it.
        /// </summary>
        public string CONFIG_WEIGHT_UNIT_TITLE {  get; set; } = string.Empty;
        public string CONFIG_WEIGHT_UNIT_KG_TITLE { get; set; } = string.Empty;
        public string CONFIG_WEIGHT_UNIT_G_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// Six excess titles, a plus and a minus side for each of X, Z and Y, in that order.
        /// </summary>
        public string CONFIG_CUBIC_EXCESS_X_PLUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CUBIC_EXCESS_X_MINUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CUBIC_EXCESS_Z_PLUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CUBIC_EXCESS_Z_MINUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CUBIC_EXCESS_Y_PLUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CUBIC_EXCESS_Y_MINUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_SKETCH_ACTION_TITLE { get; set; } = string.Empty;
        public string CONFIG_SKETCH_ACTION_REMAKE_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_SKETCH_ACTION_ADDNEW_OPT_TITLE { get; set; } = string.Empty;
        /// <summary>
        /// CILINDRIC settings: Z plus and minus, a diameter, and an AXE direction with one option
        /// per axis.
        /// </summary>
        public string CONFIG_CILINDRIC_Z_PLUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CILINDRIC_Z_MINUS_TITLE { get; set; } = string.Empty;
        public string CONFIG_CILINDRIC_DIAMETER_TITLE { get; set; } = string.Empty;
        public string CONFIG_CILINDRIC_AXE_DIRECTION_TITLE { get; set; } = string.Empty;
        public string CONFIG_CILINDRIC_AXE_DIRECTION_X_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_CILINDRIC_AXE_DIRECTION_Y_OPT_TITLE { get; set; } = string.Empty;
        public string CONFIG_CILINDRIC_AXE_DIRECTION_Z_OPT_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Result texts: a no-mass message, XYZ dimensions, block and real weights, and an action
        /// to add values to properties.
        /// </summary>
        public string NO_SOLIDS_TO_PROCESS_BODY_HAS_NO_MASS { get; set; } = string.Empty;
        public string XYZ_DIMENSIONS_TITLE { get; set; } = string.Empty;
        public string BLOCK_WEIGHT_TITLE { get; set; } = string.Empty;
        public string REAL_WEIGHT_TITLE { get; set; } = string.Empty;
        public string ADD_TO_PROPERTIES_TITLE { get; set; } = string.Empty;

    }
}
