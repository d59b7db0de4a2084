/*
 * Holds the general user-facing strings of a locale as settable string properties. Each one starts
 * as an empty string, so an entry nobody assigns reads as empty rather than null.
 */
namespace SybeTia.CLib.Models.Locales
{
    public class MCGeneralLocale
    {
        public string WELCOME_TO_SYBETIA_MESSAGE { get; set; } = String.Empty;
        public string YES_TITLE { get; set; } = String.Empty;
        public string NO_TITLE { get; set; } = String.Empty;
        public string ON_REQUEST_FAILED_MESSAGE { get; set; } = String.Empty;
        public string ON_CONNECTION_OFFLINE_MESSAGE { get; set; } = String.Empty;
        public string ON_LOAD_FAILED_MESSAGE { get; set; } = String.Empty;
        public string ON_CURRENT_INSTALLED_VERSION_IS_OBSOLETE_MESSAGE { get; set; } = String.Empty;
        public string ON_DEVICE_IS_BLOCKED_MESSAGE { get; set; } = String.Empty;
        public string LOADING_MESSAGE { get; set; } = String.Empty;
        public string SEARCHBAR_HINT { get; set; } = String.Empty;

        /// <summary>
        /// Three titles, one for each version-type label: stable, obsolete and latest.
        /// </summary>
        public string VERSION_TYPE_STABLE_TITLE { get; set; } = String.Empty;
        public string VERSION_TYPE_OBSOLETE_TITLE { get; set; } = String.Empty;
        public string VERSION_TYPE_LATEST_TITLE { get; set; } = String.Empty;

        /// <summary>
        /// Update prompt texts. The security-update case has its own title and message next to the
        /// regular pair, and three titles follow for the update-now, schedule and remind-later
        /// choices.
        /// </summary>
        public string ON_UPDATE_AVAILABLE_TITLE { get; set; } = String.Empty;
        public string ON_UPDATE_AVAILABLE_MESSAGE { get; set; } = String.Empty;
        public string ON_SECURITY_UPDATE_AVAILABLE_MESSAGE { get; set; } = String.Empty;
        public string ON_SECURITY_UPDATE_AVAILABLE_TITLE { get; set; } = String.Empty;
        public string UPDATE_NOW_TITLE { get; set; } = String.Empty;
        public string SCHEDULE_UPDATE_TITLE { get; set; } = String.Empty;
        public string REMIND_LATER_TITLE { get; set; } = String.Empty;
    }
}
