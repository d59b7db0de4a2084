/*
 * Notifications section strings: the inherited TITLE, a nested categories locale created at
 * construction, and titles for the registry date and for the read and unread states.
 */
using SybeTia.CLib.Models.Locales.SECTIONS.NOTIFICATIONS;

namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    public class MCNotificationsLocale : MCSectionLocaleBase
    {
        public MCNotificationsCategoriesLocale CATEGORIES { get; set; } = new MCNotificationsCategoriesLocale();
        public string REGISTRYDATE_TITLE { get; set; } = string.Empty;
        public string READED_TITLE { get; set; } = string.Empty;
        public string NOTREADED_TITLE { get; set; } = string.Empty;
    }
}
