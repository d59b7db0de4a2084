/*
 * Adds one message about the document's active configuration to the inherited tool keys.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolDeleteDisplayStatesAssemblyLocale() : MCToolLocaleBase()
    {
        public string DOCUMENT_ACTIVE_CONFIGURATION_MESSAGE { get; set; } = string.Empty;
    }
}
