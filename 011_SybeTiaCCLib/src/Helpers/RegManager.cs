/*
 * Reads and writes per-user settings as string values under a fixed HKEY_CURRENT_USER key, each
 * named after an MCRegKey_e member, and reads the installed version from the machine's uninstall
 * entry. GetPropValue returns the stored string, else the DefaultValues entry's text, else empty.
 * GetPropValue<T> parses that text as a string, bool, enum or JSON, and SetPropValue writes raw
 * strings or JSON-serialized objects, so values written as objects round-trip through the generic
 * reader. SetAddinRegistryIcons writes the paths of icon files that exist into the given keys.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using Newtonsoft.Json;
using SolidWorks.Interop.swconst;
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows;
using Microsoft.Win32;

namespace SybeTia.CCLib.Helpers;

public static class RegManager {
    private static readonly string AddinKeyPath = @"SOFTWARE\VALRITOR\SybeTia";
    private static RegistryKey? _MCRegkey { get; set; }
    public static RegistryKey MCREGKEY {
        get {
            // Every read of MCREGKEY opens the key, or creates it, with write access and returns a
            // new RegistryKey; the private field only keeps the most recent one.
            var regKey = Registry.CurrentUser.OpenSubKey(AddinKeyPath, true);
            if (regKey == null) {
                regKey = Registry.CurrentUser.CreateSubKey(AddinKeyPath, true);
            }
            _MCRegkey = regKey;
            return _MCRegkey;
        }
    }
    public const string SWAddinKeyName = @"SOFTWARE\SolidWorks\Addins\{811BFDD3-8D8A-4E11-9F19-63C544B66D96}";

    public const string SWAddinStartupKeyName = @"SOFTWARE\SolidWorks\AddInsStartup\{811BFDD3-8D8A-4E11-9F19-63C544B66D96}";
    public const string SWAddinGUID = "811BFDD3-8D8A-4E11-9F19-63C544B66D96";

    public static readonly Guid InstallationGuid = Guid.Parse("53B5A7DA-1E5F-4D00-A41E-CC4EBE869067");
    /// <summary>
    /// Produces a path ending in Uninstall\{GUID}_is1, with the GUID in upper case.
    /// </summary>
    public static readonly string InstallationKeyPath = @"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{"
        + InstallationGuid.ToString().ToUpper() + "}_is1";

    /// <summary>
    /// Opened read-only from HKEY_LOCAL_MACHINE once, at type initialization; it is null when the
    /// uninstall entry does not exist, which GetAppVersion checks.
    /// </summary>
    public static readonly RegistryKey MCINSTALLREGKEY = Registry.LocalMachine.OpenSubKey(InstallationKeyPath, false);
    /// <summary>
    /// Fallbacks for missing or non-string values, returned as their ToString text. CurrentLocale
    /// gives "pt-PT", AutomaticUpdatesVerification gives "True", which bool.TryParse accepts, and
    /// the null dates give an empty string, which the generic reader turns into default.
    /// </summary>
    public static readonly Dictionary<MCRegKey_e, object> DefaultValues = new(){
        { MCRegKey_e.UID,"" },
        { MCRegKey_e.CurrentLocale, "pt-PT" },
        { MCRegKey_e.Session,"" },
        { MCRegKey_e.InstallationPath, "" },
        { MCRegKey_e.SupportFilePath, "" },
        { MCRegKey_e.PendingIssue, new Issue() {
            Description = string.Empty, PhoneContact = string.Empty, RelatedProduct = default,
            RequesterName = string.Empty, Title = string.Empty
        } },
        { MCRegKey_e.Favorites, Array.Empty<string>() },
        { MCRegKey_e.AutomaticUpdatesVerification, true },
        { MCRegKey_e.UpdateType, MCVersionType_e.Stable },
        { MCRegKey_e.PendingInstallationPath, "" },
        { MCRegKey_e.LastCheckedDate, (DateTime?)null },
        { MCRegKey_e.LastNotifiedDate, (DateTime?)null },
        { MCRegKey_e.SnoozeUntilDate, (DateTime?)null },
    };
    /// <summary>
    /// No generic but returns a string.
    /// </summary>
    /// <param name="regkey"> Regedit key.</param>
    public static string GetPropValue(MCRegKey_e regkey) {
        // Only string-typed registry values are used; a missing value or a value of another
        // registry type falls through to the default.
        if (MCREGKEY.GetValue(Enum.GetName(regkey)) is string strVal)
            return strVal;

        if (DefaultValues.TryGetValue(regkey, out var defaultVal))
            return defaultVal?.ToString() ?? string.Empty;

        return string.Empty;
    }

    /// <summary>
    /// Updates every registry location that may be reading app icon path values.
    /// </summary>
    public static void SetAddinRegistryIcons(RegistryKey[] registryKeys) {
        // Icon paths come from the default brightness theme value, and entries whose file is
        // missing are skipped, so no key is pointed at an absent file.
        var iconPaths = CGenerals.GenerateIconPathsAccordingToPreferences(default(swInterfaceBrightnessTheme_e));
        foreach (var entry in iconPaths) {
            // The value name is "Icon Path " followed by the dictionary key, so an entry keyed K
            // becomes "Icon Path K" in every given key.
            var valueName = $"Icon Path {entry.Key}";
            var iconPath = entry.Value;
            if (!File.Exists(iconPath))
                continue;

            foreach (var registryKey in registryKeys) {
                registryKey.SetValue(valueName, iconPath);
            }
        }
    }

    /// <summary>
    /// Updates the icon path values for the add-in registration.
    /// </summary>
    public static void SetAddinRegistryIcons(RegistryKey registryKey) {
        SetAddinRegistryIcons([registryKey]);
    }
    public static T? GetPropValue<T>(MCRegKey_e regkeyOpt) {

        try {
            var value = GetPropValue(regkeyOpt);

            // Blank text, and any parse or JSON error caught below, yields default(T): null for
            // DateTime? and false for bool.
            if (string.IsNullOrWhiteSpace(value))
                return default;

            if (typeof(T) == typeof(string))
                return (T)(object)value;

            if (typeof(T) == typeof(bool))
                return bool.TryParse(value, out var boolResult) ? (T)(object)boolResult : default;

            if (typeof(T).IsEnum) {
                return Enum.TryParse(typeof(T), value, out var enumResult) ? (T)enumResult : default;
            }
            // Other types, such as DateTime?, are read as JSON, which matches what the object
            // overload of SetPropValue writes.
            return JsonConvert.DeserializeObject<T>(value);
        }
        catch (Exception) {
            return default;
        }

    }

    public static void SetPropValue(MCRegKey_e regkey, string value) {
        MCREGKEY.SetValue(Enum.GetName(regkey), value);
    }

    /// <summary>
    /// Overload choice follows the static type, so a string passed as object is stored with JSON
    /// quotes. A null value is stored as the text null, which JSON deserializes back to null.
    /// </summary>
    public static void SetPropValue(MCRegKey_e regkey, object value) {
        var json = JsonConvert.SerializeObject(value);
        SetPropValue(regkey, json);
    }

    /// <summary>
    /// Gets the version from the installed app's DisplayVersion reg key
    /// </summary>
    /// <returns>Version object</returns>
    public static MCVersionBase GetAppVersion() {
        // If the uninstall key or a parseable DisplayVersion is absent, the new MCVersionBase is
        // returned without its Version being set.
        MCVersionBase version = new();
        if (MCINSTALLREGKEY is not null) {
            var registryValue = MCINSTALLREGKEY.GetValue("DisplayVersion") as string;
            if (registryValue != null && Version.TryParse(registryValue, out Version? appVersion) && appVersion != null) {
                version.Version = appVersion;
            }
        }
        return version;
    }
}
