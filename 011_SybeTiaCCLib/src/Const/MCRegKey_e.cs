namespace SybeTia.CCLib.Const
{
    /// <summary>
    /// The members are names of stored settings, so renaming one stops existing stored values being
    /// found.
    /// </summary>
    public enum MCRegKey_e
    {
        UID, //Local Machine ID
        UUID, //Installation ID
        CurrentLocale, Session, InstallationPath, SupportFilePath,
        PendingIssue, Favorites, AutomaticUpdatesVerification, UpdateType, PendingInstallationPath,
        LastIssuesEvaluationDates, LastCheckForUpdatesDate, LastCheckedDate, LastNotifiedDate, SnoozeUntilDate, DecoderCharSeparatorID,
        DAMS_DIRECTORY, //Folder opened by SettingsViewModel.UpdateNow
        AddinTitle, AddinDescription, StartAtStartup //The add-in's own values, reset at registration
    }
}
