/*
 * Gathers licence serials, connected tenant codes, installed product entries, version text and
 * add-in status. It reads these from the Windows registry, from a local HTTP diagnostics page and
 * from a running SolidWorks session. Each public method stands alone and can be called in any
 * order; they share only the constant URL and the two read-only filter arrays. Most lookups catch
 * their own failures and return an empty string, array or list instead of throwing, so a missing
 * key or an unreachable service looks the same as no data.
 */
using Microsoft.Win32;
using SybeTia.CLib.Models;
using SolidWorks.Interop.sldworks;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Management;
using System.Net.Http;
using System.Net.NetworkInformation;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Helpers
{
    public static class SWSystemInfo
    {
        /// <summary>
        /// Local diagnostics page scraped by GetSentinelKeyIdsAsync; only the loopback host is
        /// contacted.
        /// </summary>
        private const string SentinelDevicesUrl = "http://127.0.0.1:1947/_int_/diagnostics.html";

        /// <summary>
        /// Reads the "SolidWorks" value under the machine-wide serial number key and returns it
        /// with every space removed, so "1234 5678" becomes "12345678". A missing key, a missing
        /// value, a non-string value or any registry error all give an empty string.
        /// </summary>
        public static string GetSolidWorksLicense()
        {
            string result = string.Empty;

            try
            {
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\SolidWorks\Licenses\Serial Numbers", false);

                // The as-cast turns a value of another registry type into null, which is then
                // treated like a missing value.
                string value = key?.GetValue("SolidWorks") as string;

                if (value != null)
                {
                    key?.Close();
                    result = value.Replace(" ", "");
                }
            }
            catch
            {
                result = string.Empty;
            }
            return result;
        }

        /// <summary>
        /// Same lookup as GetSolidWorksLicense but for the "DraftSight" value under the same key,
        /// with the same space stripping and empty-string fallback.
        /// </summary>
        public static string GetDraftSightLicense()
        {
            string result = string.Empty;
            try
            {
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\SolidWorks\Licenses\Serial Numbers", false);
                string value = key?.GetValue("DraftSight") as string;
                if (value != null)
                {
                    key?.Close();

                    result = value.Replace(" ", "");
                }
            }
            catch
            {
                result = string.Empty;
            }
            return result;
        }

        /// <summary>
        /// Lists the current user's 3DEXPERIENCE app subkeys and keeps, upper-cased, the part
        /// before the first hyphen when it starts with R or r. Subkey names "r1234-abc" and
        /// "R1234-xyz" give a single "R1234", because Distinct runs after upper-casing. A registry
        /// error discards any tenants gathered so far and returns an empty array.
        /// </summary>
        public static string[] GetSWConnectedTenants()
        {
            var tenants = new List<string>();
            try
            {
                RegistryKey key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Dassault Systemes\SolidWorks Shared\Servers\3DEXPERIENCE\MyApps", false);

                var names = key?.GetSubKeyNames() ?? Array.Empty<string>();

                foreach (var keyName in names)
                {
                    // Split always returns at least one element, so parts[0] is the whole name
                    // when there is no hyphen.
                    var parts = keyName.Split("-");
                    if (parts.Length > 0 && parts[0].StartsWith("R", StringComparison.CurrentCultureIgnoreCase))
                    {
                        tenants.Add(parts[0].ToUpper());
                    }
                }
            }
            catch
            {
                tenants = new List<string>();
            }
            return tenants.Distinct().ToArray();
        }


        /// <summary>
        /// Returns the "SWOOD Design" serial from the vendor key with spaces removed. An absent
        /// key, an absent or non-string value, or an exception all give "".
        /// </summary>
        public static string GetSWOODLicense()
        {
            // Check if SWOOD Software is installed
            try
            {
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\EFICAD\SWOOD\Licenses\Serial Numbers", false);

                if (key != null)
                {
                    var value = "";

                    if (key.GetValue($"SWOOD Design") is string winVersion)
                    {
                        value = winVersion.Replace(" ", "");
                    }
                    key?.Close();

                    return value;
                }
                else
                {
                    return "";
                }
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Same as GetSWOODLicense but reads the "SWOOD CAM" value of that key.
        /// </summary>
        public static string GetSWOODCAMLicense()
        {
            // Check if SWOOD Software CAM is installed
            try
            {
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\EFICAD\SWOOD\Licenses\Serial Numbers", false);

                if (key != null)
                {
                    var value = "";

                    if (key.GetValue($"SWOOD CAM") is string winVersion)
                    {
                        value = winVersion.Replace(" ", "");
                    }
                    key?.Close();

                    return value;
                }
                else
                {
                    return "";
                }
            }
            catch
            {
                return "";
            }
        }


        /// <summary>
        /// Downloads the diagnostics page with a new HttpClient and a two-second timeout. It then
        /// takes the number in the fourth cell of each table row whose first cell is numeric. Ids
        /// are trimmed, blanks are dropped and duplicates are removed in first-seen order.
        /// Timeouts, cancellation, connection failures and parse errors all return an empty array.
        /// </summary>
        public static async Task<string[]> GetSentinelKeyIdsAsync(CancellationToken cancellationToken = default)
        {
            try
            {
                using HttpClient httpClient = new HttpClient();
                httpClient.Timeout = TimeSpan.FromSeconds(2);
                httpClient.DefaultRequestHeaders.Add("User-Agent", "MCCLIB/1.0.0");

                // The continuation does not need the caller's context; GetSOLIDCAMLicenses waits
                // on this task synchronously.
                string html = await httpClient.GetStringAsync(SentinelDevicesUrl, cancellationToken).ConfigureAwait(false);

                // Parse the HTML response for Key Id values
                // The format is: <tr><td> 1 </td><td>SL User License</td><td>Solidworks 5.22</td><td> 1234567890 </td><td>7/10/2022 10:44:39 AM</td><td> Valid </td></tr>
                var regex = new Regex(@"<tr[^>]*>\s*<td>\s*\d+\s*</td>\s*<td>.*?</td>\s*<td>.*?</td>\s*<td>\s*(?<keyId>\d+)\s*</td>", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                // Singleline lets .*? span line breaks inside a row, and the lazy quantifiers stop
                // at the nearest closing cells, so the keyId group lands on the fourth cell.
                var matches = regex.Matches(html);

                var ids = new List<string>();

                foreach (Match match in matches)
                {
                    var keyId = match.Groups["keyId"].Value.Trim();
                    if (!string.IsNullOrWhiteSpace(keyId))
                    {
                        ids.Add(keyId);
                    }
                }

                return ids.Distinct().ToArray();
            }
            catch
            {
                return Array.Empty<string>();
            }
        }

        /// <summary>
        /// Blocks the calling thread until GetSentinelKeyIdsAsync finishes, which is bounded by its
        /// two-second client timeout; ToArray hands back a new array.
        /// </summary>
        public static string[] GetSOLIDCAMLicenses()
        {
            return GetSentinelKeyIdsAsync().GetAwaiter().GetResult().ToArray();
        }

        /// <summary>
        /// Alternative parser that collects the digits after "products.html?haspid=" in page links.
        /// The HashSet removes repeats, so the order of the list is not tied to the page order.
        /// </summary>
        private static List<string> GetSentinelKeyIds(string html)
        {
            var ids = new HashSet<string>();

            var matches = Regex.Matches(html, @"products\.html\?haspid=(\d+)", RegexOptions.IgnoreCase);
            foreach (Match match in matches)
            {
                ids.Add(match.Groups[1].Value);
            }

            return ids.ToList();
        }

        /// <summary>
        /// Formats RevisionNumber as a release label: the first dotted field minus 8 gives the
        /// year, and the remaining fields form the service pack, so "31.2.1" becomes "SW 23 SP2.1
        /// (31.2.1)". A single-field string or a non-numeric first field is returned unchanged. A
        /// null app, a blank revision or an exception returns "".
        /// </summary>
        public static string GetSolidWorksVersion(SldWorks swApp)
        {
            if (swApp != null)
            {
                try
                {
                    string swVersionFull = swApp.RevisionNumber();

                    if (!string.IsNullOrWhiteSpace(swVersionFull))
                    {
                        // Example: 30.1.0 -> SW 22 SP1.0 (30.1.0)

                        var parts = swVersionFull.Split('.');

                        if (parts.Length >= 2 && int.TryParse(parts[0], out var major))
                        {
                            var year = major - 8;
                            var sp = string.Join(".", parts.Skip(1));
                            return $"SW {year} SP{sp} ({swVersionFull})";
                        }
                        else
                        {
                            return swVersionFull;
                        }


                    }
                }
                catch
                {
                }
            }
            return string.Empty;
        }


        /// <summary>
        /// Publishers accepted by IsValidSolidWorksProduct. Matching is whole-string and
        /// case-insensitive, so a publisher name with extra words does not match.
        /// </summary>
        private static readonly string[] SolidWorksPublishers =
        {
            "EFICAD",
            "Dassault Systemes Solidworks Corp",
            "SolidWorks Corporation",
            "Dassault Systemes",
            "SolidCAM"
        };

        /// <summary>
        /// Display-name fragments that reject an entry. They match case-insensitively anywhere in
        /// the name, so any product whose name contains "Update" is skipped as well.
        /// </summary>
        private static readonly string[] ExcludedTerms =
        {
            "HotFix",
            "Update",
            "Service Pack"
        };

        /// <summary>
        /// Filter for GetInstalledSolidWorksProducts: true only when both strings are non-blank,
        /// the publisher equals one of SolidWorksPublishers and the display name contains none of
        /// ExcludedTerms.
        /// </summary>
        private static bool IsValidSolidWorksProduct(
            string publisher,
            string displayName)
        {
            if (string.IsNullOrWhiteSpace(publisher) ||
                string.IsNullOrWhiteSpace(displayName))
            {
                return false;
            }

            // Publisher must match
            if (!SolidWorksPublishers.Any(p =>
                publisher.Equals(p, StringComparison.OrdinalIgnoreCase)))
            {
                return false;
            }

            // Ignore hotfixes, updates, patches
            if (ExcludedTerms.Any(term =>
                displayName.Contains(term, StringComparison.OrdinalIgnoreCase)))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Walks both the native and the WOW6432Node uninstall lists under HKLM and returns one
        /// entry per accepted name and version pair. This method has no catch, so a registry error
        /// reaches the caller.
        /// </summary>
        public static List<SolidWorksProduct> GetInstalledSolidWorksProducts()
        {
            var result = new List<SolidWorksProduct>();

            string[] uninstallPaths = new[]
            {
                @"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall",
                @"SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
            };


            foreach (var uninstallPath in uninstallPaths)
            {
                using var uninstallKey = Registry.LocalMachine.OpenSubKey(uninstallPath);
                // A missing uninstall path is skipped rather than treated as an error.
                if (uninstallKey == null) continue;

                foreach (var subKeyName in uninstallKey.GetSubKeyNames())
                {
                    using var productKey = uninstallKey.OpenSubKey(subKeyName);

                    var publisher = productKey?.GetValue("Publisher")?.ToString();
                    var displayName = productKey?.GetValue("DisplayName")?.ToString();

                    if (!IsValidSolidWorksProduct(publisher, displayName))
                        continue;

                    // A missing version becomes "", so the duplicate check below never compares
                    // against a null Version on entries added here.
                    var version = productKey?.GetValue("DisplayVersion")?.ToString() ?? string.Empty;

                    // prevent duplicates (x64/x86 mirrors)
                    if (result.Any(p =>
                        p.Name.Equals(displayName, StringComparison.OrdinalIgnoreCase) &&
                        p.Version.Equals(version, StringComparison.OrdinalIgnoreCase)))
                    {
                        continue;
                    }

                    result.Add(new SolidWorksProduct
                    {
                        Name = displayName,
                        Version = version
                    });
                }
            }

            return result;
        }

        /// <summary>
        /// Builds a newline-separated report of every registered add-in title, each prefixed with a
        /// check mark when it counts as loaded and a cross otherwise. With a live swApp, loaded
        /// means GetAddInObject returns an object for the subkey name. Without one, it falls back
        /// to the per-user startup flag. Any failure while reading the registry returns "".
        /// </summary>
        public static string GetSolidWorksAddins(SldWorks swApp)
        {
            // Keyed by add-in subkey name with case-insensitive comparison, so the same name in
            // different casing is counted once.
            var addins = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

            try
            {
                // HKLM is read first, so its title wins when the same subkey also appears under
                // HKCU.
                LoadInstalledAddins(Registry.LocalMachine, addins);
                LoadInstalledAddins(Registry.CurrentUser, addins);

                var result = new List<string>();

                foreach (var addin in addins)
                {
                    bool isLoaded = false;

                    if (swApp != null)
                    {
                        try
                        {
                            isLoaded = swApp.GetAddInObject(addin.Key) != null;
                        }
                        catch
                        {
                            isLoaded = false;
                        }
                    }
                    else
                    {
                        isLoaded = IsAddinInStartup(addin.Key);
                    }

                    string status = isLoaded ? "✓" : "✕";

                    result.Add($"{status} {addin.Value}");
                }

                return string.Join(Environment.NewLine, result);
            }
            catch
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Adds each subkey of SolidWorks\AddIns under the given root that has a non-blank Title,
        /// skipping names already present. Subkeys without a title never appear in the report.
        /// </summary>
        private static void LoadInstalledAddins(
            RegistryKey rootKey,
            Dictionary<string, string> addins)
        {
            using var key = rootKey.OpenSubKey(@"SOFTWARE\SolidWorks\AddIns");
            if (key == null) return;

            foreach (var guidName in key.GetSubKeyNames())
            {
                using var addinKey = key.OpenSubKey(guidName);
                if (addinKey == null) continue;

                var title = addinKey.GetValue("Title")?.ToString();
                if (string.IsNullOrWhiteSpace(title)) continue;

                // prevent duplicates from HKLM + HKCU
                if (!addins.ContainsKey(guidName))
                {
                    addins.Add(guidName, title);
                }
            }
        }

        /// <summary>
        /// Reads the per-user AddInsStartup value named after the add-in; any non-zero number means
        /// enabled. A missing key or value, or a value Convert.ToInt32 cannot convert, returns
        /// false.
        /// </summary>
        private static bool IsAddinInStartup(string guid)
        {
            try
            {
                using var startupKey = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\SolidWorks\AddInsStartup");
                if (startupKey == null) return false;

                var value = startupKey.GetValue(guid);
                if (value == null) return false;

                var enabled = Convert.ToInt32(value);

                return enabled != 0;
            }
            catch
            {
                return false;
            }
        }
    }
}
