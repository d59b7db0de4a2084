/*
 * Adds its own REMOVING_DISPLAY_STATES_MESSAGE, separate from the one in
 * MCToolDeleteDisplayStatesLocale.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolDeleteDisplayStatesPartLocale() : MCToolLocaleBase()
    {
        public string REMOVING_DISPLAY_STATES_MESSAGE { get; set; } = string.Empty;
    }
}
