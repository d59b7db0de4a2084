/*
 * Represents the local machine. On construction it reads an Id from the registry, gathers hardware
 * details, copies the base status and collects product license strings from the installed
 * software. SetValidSections later turns a per-product load status array and a section list into
 * ProductsAccess, SectionsAccess and a licensing Status, and sets the global default section from
 * the result. Status changes go through the property setter, which raises OnStatusChanged.
 */
using System.Management;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Const;
namespace SybeTia.CCLib.Models
{
    using System.Collections.Generic;
    using SybeTia.CLib.Const;
    using SybeTia.CLib.Models;
    using SybeTia.CLib.Helpers;
    using SolidWorks.Interop.sldworks;

    public class Device : DeviceBase
    {

        private DeviceStatus_e _status;
        /// <summary>
        /// The setter raises OnStatusChanged only when the value actually differs.
        /// </summary>
        public DeviceStatus_e Status
        {
            get => _status; set
            {
                if (_status != value)
                {
                    _status = value;
                    OnStatusChanged?.Invoke(value);
                }
            }
        }
        /// <summary>
        /// Handlers return a Task, but every raise discards it, so handlers are started and not
        /// awaited.
        /// </summary>
        public event Func<DeviceStatus_e, Task> OnStatusChanged;
        public List<KeyValuePair<Products_e, string>> Licenses { get; set; } = new List<KeyValuePair<Products_e, string>>();
        public Dictionary<Sections_e, bool> SectionsAccess { get; set; } = new Dictionary<Sections_e, bool>();
        public Dictionary<Products_e, bool> ProductsAccess { get; set; } = new Dictionary<Products_e, bool>();
        public Dictionary<string, string> SessionContext { get; set; } = new Dictionary<string, string>();

        public Device() : base()
        {
            // Id keeps whatever the base constructor set unless the registry UID value parses as a
            // Guid.
            if (Guid.TryParse(RegManager.GetPropValue(MCRegKey_e.UID), out Guid tmpId)) Id = tmpId;
            // updateHardwareInfo throws if the Windows ID does not parse as a Guid, which aborts
            // construction.
            updateHardwareInfo();
            // Copies the base class's Status into this class's own Status. No handler can be
            // attached yet, so no event fires.
            Status = base.Status;
            UpdateLicensesInfo();
        }

        public void SetValidSections(int[] loadStatus, List<Section> sections)
        {
            // A blocked device is left untouched, including both access maps and the default
            // section.
            if (Status == DeviceStatus_e.BLOCKED) return;
            var tmpStatus = Status;
            // Status starts from NeedLicense and stays there when either argument is null or
            // empty. Each assignment in this method goes through the setter and can raise
            // OnStatusChanged by itself.
            Status = DeviceStatus_e.NeedLicense;
            if (loadStatus != null && sections != null)
            {
                // Cleared in place, so a dictionary obtained earlier from GetValidProducts sees
                // the new contents.
                ProductsAccess.Clear();
                for (int i = 0; i < loadStatus.Length; i++)
                {
                    var res = loadStatus[i];
                    // Index i is cast to Products_e, and the product is granted only when its
                    // value is prime: above 1, equal to 2 or odd, and with no odd divisor from 3
                    // up to its integer square root. Example: 7 checks an empty range and is
                    // granted; 9 checks 3, which divides it, and is denied; 4 is even and denied.
                    ProductsAccess.Add((Products_e)i, res > 1 ? ((res % 2 != 0 || res == 2) && !Enumerable.Range(3, Math.Max(0, (int)Math.Sqrt(res) - 2)).Where(x => x % 2 != 0).Select(i => res % i).Any(x => x == 0)) : false);
                }
                if (sections.Count > 0 && ProductsAccess.Count > 0)
                {
                    Status = DeviceStatus_e.CustomLicense;
                    // Replaced rather than cleared, so a dictionary returned earlier by
                    // GetValidSections keeps the old values.
                    SectionsAccess = new Dictionary<Sections_e, bool>();
                    foreach (var section in sections)
                    {
                        // A section with no required licenses is open; otherwise any one granted
                        // required product opens it, and products missing from ProductsAccess
                        // count as not granted.
                        SectionsAccess[section.Id] = section.RequiredLicenses.Length == 0;
                        foreach (var pr in section.RequiredLicenses)
                        {
                            if (!SectionsAccess[section.Id]) SectionsAccess[section.Id] = ProductsAccess.ContainsKey(pr) ? ProductsAccess[pr] : false;
                            // Once any section is opened by a granted product, Status stays
                            // FullLicensed. A section that is open only because it requires
                            // nothing never reaches this line.
                            Status = Status == DeviceStatus_e.FullLicensed || SectionsAccess[section.Id] ? DeviceStatus_e.FullLicensed : DeviceStatus_e.CustomLicense;
                        }
                    }
                }

            }
            // The default section is Tools when the device is fully licensed and Licenses
            // otherwise.
            CGenerals.DefaultSection = Status == DeviceStatus_e.FullLicensed ? Sections_e.Tools : Sections_e.Licenses;
            // Compares the final status with the status on entry, so handlers receive the end
            // result in addition to whatever the setter raised for intermediate values.
            if (tmpStatus != Status && OnStatusChanged != null) OnStatusChanged(Status);
        }

        /// <summary>
        /// Both getters return the live dictionaries, not copies.
        /// </summary>
        public Dictionary<Products_e, bool> GetValidProducts() => ProductsAccess;
        public Dictionary<Sections_e, bool> GetValidSections() => SectionsAccess;

        /// <summary>
        /// Update hardware device information
        /// </summary>
        public void updateHardwareInfo()
        {
            ComputerName = WINSystemInfo.GetComputerName();
            MacAddress = WINSystemInfo.GetMacAddress();
            Disk = WINSystemInfo.GetHardDisk();
            Processor = WINSystemInfo.GetProcessor();
            Model = WINSystemInfo.GetComputerModel();
            Windows = Guid.Parse(WINSystemInfo.GetWindowsID());
            UserDomainName = WINSystemInfo.GetUserDomainName();
        }
        public void UpdateLicensesInfo()
        {
            // Each call rebuilds the list from scratch, and null or empty license strings are
            // skipped.
            Licenses.Clear();
            var siemenslicenses = new List<string>();
            var simcenterLicense = SWSystemInfo.GetSWOODLicense();
            var camlicense = SWSystemInfo.GetSWOODCAMLicense();

            if (!string.IsNullOrEmpty(simcenterLicense)) siemenslicenses.Add(simcenterLicense);
            if (!string.IsNullOrEmpty(camlicense)) siemenslicenses.Add(camlicense);


            var solidworkslicenses = new List<string>();
            var licenses = SWSystemInfo.GetSWConnectedTenants();
            var solidworksLicense = SWSystemInfo.GetSolidWorksLicense();
            if (licenses.Length > 0) solidworkslicenses.AddRange(licenses);
            if (!string.IsNullOrEmpty(solidworksLicense)) solidworkslicenses.Add(solidworksLicense);
            // Only the SOLIDWORKS group is deduplicated, covering a string that appears both among
            // the connected tenants and as the standalone license.
            solidworkslicenses = solidworkslicenses.Distinct().ToList();

            var draftlicenses = new List<string>();
            var draftLicense = SWSystemInfo.GetDraftSightLicense();
            if (!string.IsNullOrEmpty(draftLicense)) draftlicenses.Add(draftLicense);


            var solidcamlicense = SWSystemInfo.GetSOLIDCAMLicenses();

            // Entries are appended grouped by product: SWOOD, then SOLIDWORKS, DraftSight and
            // SolidCAM.
            foreach (var license in siemenslicenses) Licenses.Add(new KeyValuePair<Products_e, string>(Products_e.SWOOD, license));
            foreach (var license in solidworkslicenses) Licenses.Add(new KeyValuePair<Products_e, string>(Products_e.SOLIDWORKS, license));
            foreach (var license in draftlicenses) Licenses.Add(new KeyValuePair<Products_e, string>(Products_e.DraftSight, license));
            foreach (var license in solidcamlicense) Licenses.Add(new KeyValuePair<Products_e, string>(Products_e.SolidCAM, license));

        }

        /// <summary>
        /// Returns true for a nonzero Get3DExperienceState result, and false for zero or on any
        /// exception.
        /// </summary>
        [Obsolete]
        public bool IsSWConnected(SldWorks sldWorks)
        {
            try
            {
                return sldWorks.Get3DExperienceState() != 0;
            }
            catch
            {
                return false;
            }
        }
    }

}
