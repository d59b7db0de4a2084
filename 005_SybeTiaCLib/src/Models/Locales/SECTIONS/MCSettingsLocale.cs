namespace SybeTia.CLib.Models.Locales.SECTIONS
{
    /// <summary>
    /// Texts for the settings page, covering language choice, update checks and confirmations about
    /// closing running processes. Every property name must match a key in the locale data, or it
    /// stays empty after loading. The texts about processes that are still open belong to the exit
    /// flow, where the client asks before closing them or explains why it cannot close yet.
    /// </summary>
    public class MCSettingsLocale : MCSectionLocaleBase
    {

        /// <summary>
        /// Available translations
        /// </summary>
        public string LOCALES_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Current downloaded version title
        /// </summary>
        public string CURRENT_VERSION_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Last online available version title
        /// </summary>
        public string LAST_AVAILABLE_VERSION_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// up-to-date version title
        /// </summary>
        public string UP_TO_DATE_VERSION_TITLE { get; set; } = string.Empty;

        /// <summary>
        /// Outdated version title
        /// </summary>
        public string OUTDATED_VERSION_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Immediate instalation button title
        /// </summary>
        public string UPDATE_NOW_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Automatic updates title
        /// </summary>
        public string AUTOMATIC_UPDATES_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Check updates button title
        /// </summary>
        public string CHECK_FOR_UPDATES_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Update type combobox title
        /// </summary>
        public string UPDATE_TYPE_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Notification message about restart application
        /// </summary>
        public string CHANGED_SETTINGS_REQUIRE_RESTART_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Confirmation message title about close all process
        /// </summary>
        public string PENDING_OPENED_PROCESS_FORCE_CLOSESURE_CONFIRMATION_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Confirmation message about forcing close the runnig processes before close the client
        /// </summary>
        public string PENDING_OPENED_PROCESS_FORCE_CLOSESURE_CONFIRMATION_MESSAGE { get; set; } = string.Empty;


        /// <summary>
        /// Running process opened title
        /// </summary>
        public string PENDING_OPENED_PROCESS_TITLE { get; set; } = string.Empty;


        /// <summary>
        /// Current process opened message. You cannot close the client because are running processes.
        /// </summary>
        public string PENDING_OPENED_PROCESS_MESSAGE { get; set; } = string.Empty;
    }
}
