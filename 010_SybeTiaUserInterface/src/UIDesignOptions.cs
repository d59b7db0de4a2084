/*
 * Holds shared layout numbers, theme brushes and named styles as static fields for other UI code
 * to read. The brushes start from MCMainThemeColors or fixed colours, and the styles start as
 * empty Style objects, so every field has a value before LoadStyles runs. LoadStyles then pushes
 * the three theme brushes into the main instance's resources and replaces the other brushes and
 * most styles with resources found under fixed keys.
 */
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Helpers;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Media;

namespace SybeTia.UserInterface
{
    public static class UIDesignOptions
    {
        public static readonly int SECTIONS_BUTTONS_TOLERANCE_WIDTH = 65;

        public static readonly int BORDER_LINE_HEIGHT_PIXEL = 29;

        public static readonly int GRID_CONTENT_ITEM_TITLE_MAXLENGTH = 39;

        public static readonly int GRID_CONTENT_ITEM_WIDTH = 250;

        public static readonly int SUPPORT_ISSUE_FIELD_NOTE_FONTSIZE = 11;


        /// <summary>
        /// Unlike the readonly sizes above, this factor is a plain static field, so any caller can
        /// change it at runtime.
        /// </summary>
        public static double TOOL_SCROLLVIEW_RESIZE_FACTOR_BY_AVAILABLE_HEIGHT = 0.95;

        /// <summary>
        /// LoadStyles writes these three brushes into the resources rather than reading them back,
        /// so they stay the source of the theme colours.
        /// </summary>
        public static SolidColorBrush MainThemeColor = new SolidColorBrush(MCMainThemeColors.MainColorTheme);
        public static SolidColorBrush MainThemeColorLight = new SolidColorBrush(MCMainThemeColors.MainColorThemeLight);
        public static SolidColorBrush MainThemeColorLightLight = new SolidColorBrush(MCMainThemeColors.MainColorThemeLightLight);
        /// <summary>
        /// White and black are only initial values; LoadStyles overwrites both with the resources
        /// of the same names.
        /// </summary>
        public static SolidColorBrush MainColorBackground = new SolidColorBrush(Colors.White);
        public static SolidColorBrush MainColorForeground = new SolidColorBrush(Colors.Black);

        /// <summary>
        /// Each empty Style is a placeholder until LoadStyles assigns the resource stored under its
        /// key.
        /// </summary>
        public static Style ButtonsNoStyleNoBorder = new();
        public static Style ButtonsNoStyleDynamicBorder = new();

        public static Style BorderInLineStyle = new();

        public static Style ButtonToolOPEN = new();

        public static Style ButtonToolCONFIG = new();

        public static Style ButtonToolINFO = new();

        public static Style ButtonToolFAVOURITE = new();

        public static Style ButtonHelpBACK = new();

        public static Style ButtonHelpHOME = new();

        public static Style ButtonDefaultStyle = new();

        public static Style ComboboxDefaultStyle = new();

        public static Style ButtonSupportTeamViewer = new();

        public static Style ButtonSupportEvaluateForm = new();
        /// <summary>
        /// MainInstance is dereferenced on every line, so it must be set before this is called.
        /// Each lookup uses an as cast, so a missing key or a resource of another type sets the
        /// field to null rather than keeping its earlier value.
        /// </summary>
        public static void LoadStyles()
        {
            // These writes replace any resources with the same keys, so later lookups of these
            // keys return the brushes built from MCMainThemeColors.
            UIStaticFunctions.MainInstance.Resources["MainColorTheme"] = MainThemeColor;
            UIStaticFunctions.MainInstance.Resources["MainColorThemeLight"] = MainThemeColorLight;
            UIStaticFunctions.MainInstance.Resources["MainColorThemeLightLight"] = MainThemeColorLightLight;
            MainColorBackground = UIStaticFunctions.MainInstance.Resources["MainColorBackground"] as SolidColorBrush;
            MainColorForeground = UIStaticFunctions.MainInstance.Resources["MainColorForeground"] as SolidColorBrush;
            ButtonsNoStyleNoBorder = UIStaticFunctions.MainInstance.Resources["MCButtonNoStyleNoBorder"] as Style;
            ButtonsNoStyleDynamicBorder = UIStaticFunctions.MainInstance.Resources["MCButtonNoStyleDynamicBorder"] as Style;
            BorderInLineStyle = UIStaticFunctions.MainInstance.Resources["BorderInLineStyle"] as Style;
            ButtonToolOPEN = UIStaticFunctions.MainInstance.Resources["MCToolExecuteOPEN"] as Style;
            ButtonToolCONFIG = UIStaticFunctions.MainInstance.Resources["MCToolExecuteCONFIG"] as Style;
            ButtonToolINFO = UIStaticFunctions.MainInstance.Resources["MCToolExecuteINFO"] as Style;
            ButtonToolFAVOURITE = UIStaticFunctions.MainInstance.Resources["MCToolExecuteFAVOURITE"] as Style;
            ButtonDefaultStyle = UIStaticFunctions.MainInstance.Resources["MCButtonDefault"] as Style;
            ComboboxDefaultStyle = UIStaticFunctions.MainInstance.Resources["MCComboboxDefault"] as Style;

            ButtonSupportTeamViewer = UIStaticFunctions.MainInstance.Resources["MCSupportTeamViewer"] as Style;
            ButtonSupportEvaluateForm = UIStaticFunctions.MainInstance.Resources["MCSupportEvaluateForm"] as Style;
        }
    }
}
