/*
 * Holds two setting labels and a removal progress message for the display-state removal tool, each
 * empty until assigned.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolDeleteDisplayStatesLocale() : MCToolLocaleBase()
    {
        public string CONFIG_REMOVE_FROM_ALL_CONFIGURATIONS_TITLE { get; set; } = string.Empty;
        public string CONFIG_REMOVE_MATERIALS_ENABLED_TITLE { get; set; } = string.Empty;

        public string REMOVING_DISPLAY_STATES_MESSAGE { get; set; } = string.Empty;
    }
}
