namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    /// <summary>
    /// Represents the localization resources for the Webinars section of the application.
    /// </summary>
    public class MCWebinarsLocale() : MCSectionLocaleBase()
    {
        /// <summary>
        /// There is one title for each webinar status, and an undefined status has its own text, so
        /// every status value has something to show.
        /// </summary>
        public string UNDEFINED_STATUS_TITLE { get; set; } = string.Empty;
        public string SCHEDULED_STATUS_TITLE { get; set; } = string.Empty;
        public string BRIEFLY_STATUS_TITLE { get; set; } = string.Empty;
        public string RECORDED_STATUS_TITLE { get; set; } = string.Empty;
    }
}
