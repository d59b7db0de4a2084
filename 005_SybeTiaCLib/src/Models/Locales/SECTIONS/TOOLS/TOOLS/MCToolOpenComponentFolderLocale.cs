/*
 * Holds two console texts for a tool that opens a component's folder, both starting as
 * string.Empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolOpenComponentFolderLocale : MCToolLocaleBase
    {
        public string OPENING_THE_DOCUMENT_CONSOLE_MESSAGE { get; set; } = string.Empty;
        
        public string DOCUMENT_NEVER_SAVED_ERROR_CONSOLE_MESSAGE { get; set; } = string.Empty;
    }
}
