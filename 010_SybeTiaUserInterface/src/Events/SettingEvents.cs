/*
 * Static handlers for the settings page, which store changed settings through RegManager and
 * refresh the display of the latest version. OnSettingChange reads the sender's MCUIControlTag and
 * sends the change to a handler for that setting's key. The page must assign the static TextBlock
 * and Button fields and fill VersionTypeTempIdentifier before the handlers can affect those
 * controls. Null fields are skipped. Changing the locale raises a notification that a restart is
 * needed.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.CLib.Models.Locales;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SybeTia.UserInterface.Events
{
    static class SettingEvents
    {
        static public TextBlock TBversionsUpdateMessage;
        static public TextBlock TBLastestVersionValue;
        static public Button btnUpdateNow;

        static public void OnSettingChange(object sender, EventArgs e)
        {
            // Only a FrameworkElement whose tag has the Setting_Change action is routed. Tag data
            // that matches none of the three keys is ignored.
            if (sender is FrameworkElement element && element.Tag is MCUIControlTag controlInfo
                && controlInfo.ActionType == EventActionType_e.Setting_Change)
            {
                switch (controlInfo.Data)
                {
                    case MCRegKey_e.AutomaticUpdatesVerification:
                        OnAutomaticUpdatesChange(sender);
                        break;
                    case MCRegKey_e.CurrentLocale:
                        OnCurrentLocaleChange(sender);
                        break;
                    case MCRegKey_e.UpdateType:
                        OnUpdateTypeChange(sender);
                        break;
                }
            }
            // This runs for every CheckBox sender, whatever its tag. A tagged
            // AutomaticUpdatesVerification box is therefore written twice. An indeterminate state
            // ends up stored as false here, even though the handler above maps it to true.
            if (sender is CheckBox checkbox)
            {
                RegManager.SetPropValue(MCRegKey_e.AutomaticUpdatesVerification, checkbox.IsChecked.GetValueOrDefault());
            }
        }
        static public async void OnCheckForUpdates(object sender, EventArgs e)
        {
            if (sender is Button checkforupdatesbutton)
            {
                // Disabling the button for the length of the await stops repeated clicks from
                // starting overlapping lookups.
                checkforupdatesbutton.IsEnabled = false;
                if (TBLastestVersionValue != null)
                {
                    TBLastestVersionValue.Text = string.Empty;
                    await SetLastestAvailableTextBlockValueAndOrStyles(TBLastestVersionValue);
                }
                checkforupdatesbutton.IsEnabled = true;
            }
        }
        static void OnAutomaticUpdatesChange(object sender)
        {
            if (sender is CheckBox checkbox)
            {
                RegManager.SetPropValue(MCRegKey_e.AutomaticUpdatesVerification, checkbox.IsChecked ?? true);
            }
        }
        static public void OnCurrentLocaleChange(object sender)
        {
            if (sender is ComboBox combo)
                if (combo.SelectedItem is MCLocale locale)
                {
                    // The locale is applied and the restart notice shown only when SetLocaleByCode
                    // reports success. A false result leaves everything unchanged.
                    if (LocalesManager.SetLocaleByCode(locale.LocaleCode))
                    {
                        LocalesManager.SetLocale(locale);
                        NotifyChangedSettingNeedRestart();
                    }
                }
        }
        static public void OnUpdateTypeChange(object sender)
        {
            // The combo's items are Labels whose tag identifier is looked up in
            // VersionTypeTempIdentifier. An unknown identifier stores nothing, and a found one is
            // stored as its int value.
            if (sender is ComboBox combo)
                if (combo.SelectedItem is Label label)
                    if (label.Tag is MCUIControlTag mcinfo
                        && VersionTypeTempIdentifier.TryGetValue(mcinfo.Identifier, out MCVersionType_e versiontype))
                    {
                        RegManager.SetPropValue(MCRegKey_e.UpdateType, (int)versiontype);
                    }
        }

        static public void NotifyChangedSettingNeedRestart()
        {
            WINNotificationManager.ThrowNotification(new Notification()
            {
                Title = string.Empty,
                Category = NotificationCategories_e.REQUIREMENT,
                Description = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.CHANGED_SETTINGS_REQUIRE_RESTART_TITLE
            });
        }
        /// <summary>
        /// Maps a combo item's tag identifier to its version type. It must be filled when the
        /// update-type items are built.
        /// </summary>
        static public Dictionary<string, MCVersionType_e> VersionTypeTempIdentifier = new Dictionary<string, MCVersionType_e>();
        static public async Task<MCVersion> GetLastUpdatedVersionAccordingToPreferences()
        {
            return null;
        }
        static public async Task SetLastestAvailableTextBlockValueAndOrStyles(TextBlock textblock, MCVersion? targetVersion = null)
        {
            // A lookup happens only when the caller passes no version.
            targetVersion ??= await GetLastUpdatedVersionAccordingToPreferences();
            textblock.Text = $"{targetVersion?.Version}";
            if (targetVersion is not null)
            {
                // An equal version counts as up to date. With an app version of 2.1, a target of
                // 2.1 gives green and hides the update button, while a target of 2.2 gives salmon
                // and shows it.
                bool isup_to_date = CGenerals.AppVersion.Version >= targetVersion?.Version;
                textblock.Background = isup_to_date ? new SolidColorBrush(Colors.LightGreen) : new SolidColorBrush(Colors.Salmon);
                if (btnUpdateNow != null)
                {
                    btnUpdateNow.Visibility = isup_to_date ? Visibility.Hidden : Visibility.Visible;
                }
                if (TBversionsUpdateMessage != null)
                {
                    TBversionsUpdateMessage.Text = isup_to_date ? LocalesManager.CurrentLocale.SECTIONS.SETTINGS.UP_TO_DATE_VERSION_TITLE : LocalesManager.CurrentLocale.SECTIONS.SETTINGS.OUTDATED_VERSION_TITLE;
                    // The current time of the check is added on a second line below the message.
                    TBversionsUpdateMessage.Text += $"{Environment.NewLine}({DateTime.Now})";
                }
            }
            else
            {
                // With no version to compare, the update button, the message and the highlight are
                // all cleared.
                if (btnUpdateNow != null)
                {
                    btnUpdateNow.Visibility = Visibility.Hidden;
                }
                if (TBversionsUpdateMessage != null)
                {
                    TBversionsUpdateMessage.Text = string.Empty;
                }
                textblock.Background = null;
            }

        }

        static public async void OnUpdateNow(object sender, EventArgs e)
        {
            // Opens whatever path or URL is stored under that registry key.
            CGenerals.openProcessUrlOrPath(RegManager.GetPropValue(MCRegKey_e.GITHUB_CLIENT_OP));
        }

    }

}
