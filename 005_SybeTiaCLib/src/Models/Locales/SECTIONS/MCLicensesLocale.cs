/*
 * License section strings: the inherited TITLE plus two maintenance-service texts, both starting
 * empty.
 */
namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    public class MCLicensesLocale : MCSectionLocaleBase
    {
        public string MAINTANCE_SERVICE_TITLE { get; set; } = String.Empty;
        public string MAINTANCE_SERVICE_DAYS_LEFT { get; set; } = String.Empty;
    }
}
