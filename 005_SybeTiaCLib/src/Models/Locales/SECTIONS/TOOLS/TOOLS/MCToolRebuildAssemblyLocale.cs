/*
 * Declares a tool text class with no members of its own; whatever it carries comes from
 * MCToolLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS.TOOLS.TOOLS
{
    public class MCToolRebuildAssemblyLocale : MCToolLocaleBase
    {
        
    }
}
