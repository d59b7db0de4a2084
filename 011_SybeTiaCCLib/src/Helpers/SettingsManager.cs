/*
 * Decides whether an update notification may be shown, using three dates that RegManager persists
 * as JSON. CanNotifyVersion first checks that the version is newer than the running one and that
 * no snooze is active. For startup checks only, it then applies a one-day cooldown to security
 * patches, or, for other updates, the automatic-updates setting and a seven-day cooldown since the
 * last notification. The Record methods store the check, notification and snooze times that later
 * calls compare against.
 */
using System;
using SybeTia.CCLib.Const;
using SybeTia.CLib;
using SybeTia.CLib.Models;

namespace SybeTia.CCLib.Helpers;

public static class SettingsManager {
    public static DateTime? LastCheckedDate {
        get => RegManager.GetPropValue<DateTime?>(MCRegKey_e.LastCheckedDate);
        set => RegManager.SetPropValue(MCRegKey_e.LastCheckedDate, value);
    }

    public static DateTime? LastNotifiedDate {
        get => RegManager.GetPropValue<DateTime?>(MCRegKey_e.LastNotifiedDate);
        set => RegManager.SetPropValue(MCRegKey_e.LastNotifiedDate, value);
    }

    public static DateTime? SnoozeUntilDate {
        get => RegManager.GetPropValue<DateTime?>(MCRegKey_e.SnoozeUntilDate);
        set => RegManager.SetPropValue(MCRegKey_e.SnoozeUntilDate, value);
    }

    private static readonly TimeSpan FeatureUpdateCooldown = TimeSpan.FromDays(7);
    private static readonly TimeSpan SecurityPatchCooldown = TimeSpan.FromDays(1);

    public const string UpdateActionKey = "UpdateAction";
    public const string VersionTypeKey = "VersionType";
    public const string ScheduledForKey = "ScheduledFor";
    public const string SnoozeMinutesKey = "SnoozeMinutes";

    public static bool IsSnoozed(DateTime now) {
        // The comparison is strict, so a snooze ending exactly at now has already expired.
        if (SnoozeUntilDate is DateTime until)
            return until > now;

        return false;
    }

    public static bool CanNotifyVersion(
        MCVersionBase version,
        bool automaticUpdatesEnabled,
        DateTime now,
        bool startupCheck,
        out string reason) {
        reason = string.Empty;

        // A null version, or one that is not newer than CGenerals.AppVersion, blocks every case,
        // security patches included.
        if (version is null || version.Version <= CGenerals.AppVersion.Version) {
            reason = "No newer version is available.";
            return false;
        }

        if (IsSnoozed(now)) {
            reason = "Update notification is snoozed until a later time.";
            return false;
        }

        // Checks that are not startup checks bypass both the cooldowns and the automatic-updates
        // setting.
        if (!startupCheck)
            return true;

        var lastNotifiedDate = LastNotifiedDate;
        if (version.IsSecurityPatch) {
            // Example: notified at 09:00, now 08:59 the next day, so 09:00 plus one day is later
            // and the patch is blocked; at 09:00 exactly it passes.
            if (lastNotifiedDate is DateTime notified && notified.Add(SecurityPatchCooldown) > now) {
                reason = "Security patch notification throttled for 24 hours.";
                return false;
            }

            return true;
        }

        // Only non-security updates respect the user's automatic-updates setting; security patches
        // were already decided above.
        if (!automaticUpdatesEnabled) {
            reason = "Version verification is disabled by the user.";
            return false;
        }

        if (lastNotifiedDate is DateTime lastNotified && lastNotified.Add(FeatureUpdateCooldown) > now) {
            reason = "Feature update notification throttled for 7 days.";
            return false;
        }

        return true;
    }

    public static void RecordStartupCheck(DateTime now) => LastCheckedDate = now;

    public static void RecordNotificationShown(DateTime now) => LastNotifiedDate = now;

    /// <summary>
    /// Measured from local DateTime.Now, so IsSnoozed compares correctly only against a local now.
    /// </summary>
    public static void RecordSnooze(TimeSpan duration) => SnoozeUntilDate = DateTime.Now.Add(duration);

    public static void RecordSnoozeUntil(DateTime until) => SnoozeUntilDate = until;
}
