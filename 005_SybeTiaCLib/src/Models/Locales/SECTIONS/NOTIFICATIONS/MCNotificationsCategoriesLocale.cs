namespace SybeTia.CLib.Models.Locales.SECTIONS.NOTIFICATIONS
{
    /// <summary>
    /// Represents a localizable resource model used throughout SybeTia Addins.
    /// Provides UI texts, messages, and contextual text used by views or addins.
    /// </summary>
    public class MCNotificationsCategoriesLocale
    {   
        /// <summary>
        /// One title for each notification category.
        /// </summary>
        public string SYSTEM_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// The name keeps its spelling as it stands, because the locale data matches it by name.
        /// </summary>
        public string MAINTANCE_EXPIRATION_TITLE { get; set; } = string.Empty;

        public string MARKETING_TITLE { get; set; } = string.Empty;

        public string WARNING_TITLE { get; set; } = string.Empty;

        public string NEWS_TITLE { get; set; } = string.Empty;

        public string ISSUES_TITLE { get; set; } = string.Empty;

    }
}
