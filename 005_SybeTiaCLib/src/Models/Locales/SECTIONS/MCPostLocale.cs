/*
 * Post section strings, holding only the TITLE inherited from MCSectionLocaleBase.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    public class MCPostLocale : MCSectionLocaleBase
    {
    }
}
