/*
 * Help section strings, holding only the TITLE inherited from MCSectionLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    public class MCHelpLocale : MCSectionLocaleBase
    {
    }
}
