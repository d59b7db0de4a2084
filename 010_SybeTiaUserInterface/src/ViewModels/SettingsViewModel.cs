using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CLib.Models.Locales;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Media;

namespace SybeTia.UserInterface.ViewModels
{
    /// <summary>
    /// Settings screen state; setters for automatic updates, update channel and locale write
    /// through to the registry (locale via LocalesManager), while version fields are filled only by
    /// server callbacks.
    /// </summary>
    public class SettingsViewModel : INotifyPropertyChanged
    {
        #region Fields

        /// <summary>
        /// Backing fields are assigned directly in LoadSettings so that loading values does not
        /// write them back or raise change notifications.
        /// </summary>
        private bool _automaticUpdates;
        private MCVersionType_e _updateType;
        private MCLocale? _selectedLocale;
        private MCVersion? _latestVersion;
        private string _versionCheckMessage = string.Empty;
        private DateTime? _lastCheckTime;
        private SolidColorBrush? _latestVersionBackground;
        private bool _isUpdating;

        #endregion Fields

        #region Events

        public event PropertyChangedEventHandler? PropertyChanged;

        #endregion Events

        #region Properties

        /// <summary>
        /// Platform Strings List.
        /// </summary>
        public ObservableCollection<MCLocale> LocalesList { get; }

        /// <summary>
        /// Latests Versions List.
        /// </summary>
        public ObservableCollection<MCVersion> VersionsList { get; }

        /// <summary>
        /// Get or set whether <see cref="SybeTia"/> will check and automatically update itself based on <see cref="UpdateType"/> choice or not.
        /// </summary>
        public bool AutomaticUpdates
        {
            get => _automaticUpdates;
            set
            {
                // The equality guard keeps a rebind with the same value from rewriting the
                // registry.
                if (_automaticUpdates != value)
                {
                    _automaticUpdates = value;
                    OnPropertyChanged();

                    //save setting through register.
                    RegManager.SetPropValue(MCRegKey_e.AutomaticUpdatesVerification, value);
                }
            }
        }

        /// <summary>
        /// Get or Set <see cref="SybeTia"/> what update version type to receive.
        /// </summary>
        public MCVersionType_e UpdateType
        {
            get => _updateType;
            set
            {
                // Stored as its int value, and LoadSettings reads it back as an int and casts it,
                // so the enum's numeric values must stay stable.
                if (_updateType != value)
                {
                    _updateType = value;
                    OnPropertyChanged();

                    //save setting through register.
                    RegManager.SetPropValue(MCRegKey_e.UpdateType, (int)value);
                }
            }
        }

        public MCLocale? SelectedLocale
        {
            get => _selectedLocale;
            set
            {
                // A null assignment, as a combo box may send when its list is reset, is ignored so
                // the current locale is never cleared from the UI side.
                if (_selectedLocale != value && value != null)
                {
                    _selectedLocale = value;
                    OnPropertyChanged();

                    //sets the SybeTia current locale (and calls apply method to apply all visible strings in the application).
                    LocalesManager.SetLocale(value);

                    //Notify the user that changed settings require an application restart to take effect.
                    NotifyChangedSettingNeedRestart();
                }
            }
        }

        /// <summary>
        /// The latests application version available.
        /// </summary>
        public MCVersion? LatestVersion
        {
            get => _latestVersion;
            private set
            {
                if (_latestVersion != value)
                {
                    _latestVersion = value;
                    OnPropertyChanged();

                    // The status text and colour are recomputed whenever the latest version
                    // changes.
                    UpdateVersionCheckStatus();
                }
            }
        }

        /// <summary>
        /// Current application version.
        /// </summary>
        public string CurrentVersion => CGenerals.AppVersion.Version.ToString();

        /// <summary>
        /// Last version check message for display.
        /// </summary>
        public string VersionCheckMessage
        {
            get => _versionCheckMessage;
            private set
            {
                if (_versionCheckMessage != value)
                {
                    _versionCheckMessage = value;
                    OnPropertyChanged();
                }
            }
        }

        /// <summary>
        /// Last time the application checked for updates.
        /// </summary>
        public DateTime? LastCheckTime
        {
            get => _lastCheckTime;
            private set
            {
                if (_lastCheckTime != value)
                {
                    _lastCheckTime = value;
                    OnPropertyChanged();
                }
            }
        }

        /// <summary>
        /// Background color based on version status (green if up to date, red if update available).
        /// </summary>
        public SolidColorBrush? LatestVersionBackground
        {
            get => _latestVersionBackground;
            private set
            {
                if (_latestVersionBackground != value)
                {
                    _latestVersionBackground = value;
                    OnPropertyChanged();
                }
            }
        }

        /// <summary>
        /// Indicates whether the application is currently updating.
        /// </summary>
        public bool IsUpdating
        {
            get => _isUpdating;
            private set
            {
                if (_isUpdating != value)
                {
                    _isUpdating = value;
                    OnPropertyChanged();
                }
            }
        }

        /// <summary>
        /// Determines if an update is available (latest version is newer than current).
        /// </summary>
        public bool IsUpdateAvailable => LatestVersion != null && CGenerals.AppVersion.Version < LatestVersion.Version;

        #endregion Properties

        /// <summary>
        /// Ctor.
        /// </summary>
        public SettingsViewModel()
        {
            //get the locales from the LocaleStorage, and bind the platformLocales List to the UI locales = Whenever a collection is changed, the ui List will be updated.
            LocalesList = StorageManager.Instance.LOCALES.Content;

            //get the Versions from the GetVersionsStorage, and bind the versionsList List to the UI Versions = Whenever a collection is changed, the ui List will be updated.
            VersionsList = StorageManager.Instance.VERSIONS.Content;

            //subscribe to the CollectionChanged event to handle when platform locales are received.
            LocalesList.CollectionChanged += LocalesList_CollectionChanged;

            // Reads the registry and may write defaults back, so constructing this view model has
            // registry side effects.
            LoadSettings();
        }

        /// <summary>
        /// Loads the settings.
        /// </summary>
        private void LoadSettings()
        {
            #region Automatic Updates

            string? automaticUpdatesPropValue = RegManager.GetPropValue(MCRegKey_e.AutomaticUpdatesVerification);
            // Default when the value is missing or unreadable: automatic updates on.
            bool automaticUpdates = true;
            if (!string.IsNullOrEmpty(automaticUpdatesPropValue))
            {
                try
                {
                    automaticUpdates = JsonConvert.DeserializeObject<bool>(automaticUpdatesPropValue);
                }
                catch
                {
                    // A stored value that is not valid JSON for a bool is replaced by the default
                    // and persisted, so the bad value is not parsed again next start.
                    automaticUpdates = true;
                    RegManager.SetPropValue(MCRegKey_e.AutomaticUpdatesVerification, automaticUpdates);
                }
            }
            else
            {
                RegManager.SetPropValue(MCRegKey_e.AutomaticUpdatesVerification, automaticUpdates);
            }
            _automaticUpdates = automaticUpdates;

            #endregion Automatic Updates

            #region Update Type

            string? updateTypePropValue = RegManager.GetPropValue(MCRegKey_e.UpdateType);
            // Default channel when nothing valid is stored.
            MCVersionType_e updateType = MCVersionType_e.Stable;
            if (!string.IsNullOrEmpty(updateTypePropValue))
            {
                try
                {
                    // Any integer is accepted and cast, so a number outside the enum's defined
                    // values passes through unchecked.
                    updateType = (MCVersionType_e)JsonConvert.DeserializeObject<int>(updateTypePropValue);
                }
                catch
                {
                    updateType = MCVersionType_e.Stable;
                    RegManager.SetPropValue(MCRegKey_e.UpdateType, (int)updateType);
                }
            }
            else
            {
                RegManager.SetPropValue(MCRegKey_e.UpdateType, (int)updateType);
            }
            _updateType = updateType;

            #endregion Update Type

            #region Selected Locale

            // The locales may not be loaded yet; the CollectionChanged handler repeats this once
            // they arrive.
            UpdateSelectedLocaleFromSettings();

            #endregion Selected Locale
        }

        /// <summary>
        /// Handles the CollectionChanged event for platform locales and sets the selected locale based on saved settings.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The event arguments.</param>
        private void LocalesList_CollectionChanged(object? sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // Remove and Move are ignored because they cannot bring in the saved locale.
            if (e.Action == System.Collections.Specialized.NotifyCollectionChangedAction.Add || e.Action == System.Collections.Specialized.NotifyCollectionChangedAction.Replace || e.Action == System.Collections.Specialized.NotifyCollectionChangedAction.Reset)
            {
                UpdateSelectedLocaleFromSettings();
            }
        }

        /// <summary>
        /// Updates the selected locale based on the current locale code from settings.
        /// </summary>
        private void UpdateSelectedLocaleFromSettings()
        {
            string? currentLocaleCode = LocalesManager.GetCurrentLocaleCode();
            // With no saved code or no locales, the selection is cleared through the field, which
            // avoids the setter's SetLocale call and restart notice.
            if (string.IsNullOrEmpty(currentLocaleCode) || LocalesList.Count == 0)
            {
                _selectedLocale = null;
                OnPropertyChanged(nameof(SelectedLocale));
                return;
            }

            MCLocale? foundLocale = LocalesList.FirstOrDefault(l => l.LocaleCode == currentLocaleCode);
            // When the saved code is absent from the list, the previous selection is kept.
            if (foundLocale != null && _selectedLocale != foundLocale)
            {
                _selectedLocale = foundLocale;
                OnPropertyChanged(nameof(SelectedLocale));
            }
        }

        #region "Methods"

        /// <summary>
        /// Binary semaphore; only CurrentCount is read here, and the release happens in
        /// OnReceivedCheckForUpdatesResponse.
        /// </summary>
        private SemaphoreSlim _checkingForUpdatesLock = new SemaphoreSlim(1, 1);

        /// <summary>
        /// Requests a check for updates from the server.
        /// </summary>
        /// <returns>A task representing the asynchronous operation.</returns>
        public async Task CheckForUpdatesAsync()
        {
            // Skips the request while the semaphore count is zero; nothing in this method takes
            // it.
            if (_checkingForUpdatesLock.CurrentCount == 0)
            {
                return;
            }

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.CheckForUpdates();
            }
            catch (Exception ex)
            {
                // Failures are logged instead of rethrown, so a UI caller awaiting this never sees
                // an exception.
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new Log() { Category = LogCategory_e.Error, Name = "MCUI-SETTINGSVIEWMODEL-CHECKUPDATES", Value = ex.ToString() });
            }
        }

        /// <summary>
        /// Updates the version check message and background color based on the current version.
        /// </summary>
        private void UpdateVersionCheckStatus()
        {
            if (LatestVersion != null)
            {
                // Equal versions count as up to date, matching IsUpdateAvailable's strict
                // less-than.
                bool isUpToDate = CGenerals.AppVersion.Version >= LatestVersion.Version;
                LatestVersionBackground = isUpToDate
                    ? new SolidColorBrush(Colors.LightGreen)
                    : new SolidColorBrush(Colors.Salmon);

                string message = isUpToDate
                    ? LocalesManager.CurrentLocale.SECTIONS.SETTINGS.UP_TO_DATE_VERSION_TITLE
                    : LocalesManager.CurrentLocale.SECTIONS.SETTINGS.OUTDATED_VERSION_TITLE;
                
                // Add last check time if available
                if (LastCheckTime != null)
                {
                    // LastCheckTime is set after LatestVersion in the response handler, so on the
                    // first response the time is not yet there and is left out of the message.
                    message += $"{Environment.NewLine}({LastCheckTime.Value})";
                }

                VersionCheckMessage = message;
                // IsUpdateAvailable is computed, so it must be raised by hand whenever
                // LatestVersion changes.
                OnPropertyChanged(nameof(IsUpdateAvailable)); // Update button state
            }
            else
            {
                LatestVersionBackground = null;
                VersionCheckMessage = string.Empty;
                OnPropertyChanged(nameof(IsUpdateAvailable)); // Update button state
            }
        }

        /// <summary>
        /// Opens the directory stored in the settings, if any.
        /// </summary>
        public void UpdateNow()
        {
            //get the stored directory
            string? damsDirectory = RegManager.GetPropValue(MCRegKey_e.DAMS_DIRECTORY);
            if (!string.IsNullOrEmpty(damsDirectory))
            {
                CGenerals.openProcessUrlOrPath(damsDirectory);
            }
        }

        /// <summary>
        /// Initiates an update of the application using the latest available version.
        /// </summary>
        /// <returns>A task representing the asynchronous operation.</returns>
        public async Task UpdateNowAsync()
        {
            // Guards against starting a second update while one is still running.
            if (LatestVersion == null || IsUpdating)
            {
                return;
            }

            try
            {
                IsUpdating = true;
                // Sends the channel of the latest version, not the user's UpdateType setting.
                await MCContext.APPINSTANCE.CLIENT.DataController.UpdateNow((int)LatestVersion.Type);

                // The update process has started on the server
                // The actual update will be provided through OnUpdateInProgress callback
                VersionCheckMessage = $"Update to version {LatestVersion.Version} has started...";
            }
            catch (Exception ex)
            {
                // Reset update state on error
                IsUpdating = false;
                // IsUpdating is reset before logging so the button is enabled again even if
                // logging fails.
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new Log() { Category = LogCategory_e.Error, Name = "MCUI-SETTINGSVIEWMODEL-UPDATENOW", Value = ex.ToString() });
            }
        }

        /// <summary>
        /// Notify the user that the changed settings needs app intance restart to take its effect.
        /// </summary>
        private void NotifyChangedSettingNeedRestart()
        {
            WINNotificationManager.ThrowNotification(new Notification() { Title = string.Empty, Category = NotificationCategories_e.WARNING, Description = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.CHANGED_SETTINGS_REQUIRE_RESTART_TITLE });
        }

        #endregion

        protected virtual void OnPropertyChanged([System.Runtime.CompilerServices.CallerMemberName] string? propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// Received Check For Updates Response From The Server.
        /// </summary>
        /// <param name="version">Version Details Object.</param>
        internal void OnReceivedCheckForUpdatesResponse(MCVersion version)
        {
            // The order sets LatestVersion before LastCheckTime, so the status message built in
            // the LatestVersion setter uses the previous check time.
            LatestVersion = version;
            LastCheckTime = DateTime.Now;

            //check whether a newer version is available
            if (version.Version > CGenerals.AppVersion.Version)
            {
                OnPropertyChanged(nameof(IsUpdateAvailable));
            }

            //release the updating flag
            if (_checkingForUpdatesLock.CurrentCount == 0)
                _checkingForUpdatesLock.Release();
        }

        /// <summary>
        /// Received Update Now Response From The Server.
        /// </summary>
        /// <param name="response">Update Response Object.</param>
        internal void OnReceivedUpdateNowResponse(UpdateNowResponse response)
        {
            // Reset update state
            IsUpdating = false;

            // On success nothing is shown here; progress arrives through OnUpdateInProgress.
            if (!response.Success)
            {
                WINNotificationManager.ThrowNotification(new Notification() { Title = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.UPDATE_NOW_TITLE, Category = NotificationCategories_e.WARNING, Description = response.Message ?? "Failed to update the application" });
            }
        }

        /// <summary>
        /// Handles update in progress notification from server.
        /// </summary>
        /// <param name="info">Update progress information.</param>
        internal void OnUpdateInProgress(UpdateInProgressInfo info)
        {
            // The server's progress flag overrides the local IsUpdating, so it can be cleared
            // without a final response.
            IsUpdating = info.InProgress;

            // An empty message keeps the last status text.
            if (!string.IsNullOrEmpty(info.Message))
            {
                VersionCheckMessage = info.Message;
            }
        }
    }
}
