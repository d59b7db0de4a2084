/*
 * Gives every derived tool locale an empty TITLE and START_EXECUTION_BUTTON.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS
{
    public class MCToolLocaleBase()
    {
        public string TITLE { get; set; } = string.Empty;
        public string START_EXECUTION_BUTTON { get; set; } = string.Empty;
    }
}
