/*
 * Reads version and license details from a SolidWorks instance once, in the constructor: the
 * license code becomes a title through GetLicenseTitle, GetBuildNumbers2 supplies three build
 * strings, and RevisionNumber is split on dots into Major, Minor and Revision.
 */
using System.Linq;
using SolidWorks.Interop.sldworks;

namespace SybeTia.CCLib.Models.solidworksapi
{
    public class SWVersion
    {
        public string Type { get; private set; }
        public string BaseVersion { get; private set; }
        public string CurrentVersion { get; private set; }
        public string HotFixes { get; private set; }
        /// <summary>
        /// -1 stays when the revision string has too few numeric parts.
        /// </summary>
        public int Major { get; private set; } = -1;
        public int Minor { get; private set; } = -1;
        public int Revision { get; private set; } = -1;

        public SWVersion(SldWorks SwApp)
        {
            Type = (GetLicenseTitle(SwApp.GetCurrentLicenseType()));
            SwApp.GetBuildNumbers2(out string BaseVersion, out string CurrentVersion, out string HotFixes);
            this.BaseVersion = BaseVersion;
            this.CurrentVersion = CurrentVersion;
            this.HotFixes = HotFixes;
            SwApp.RevisionNumber().Split('.').ToList().ForEach(x =>
            {
                if (int.TryParse(x, out int value))
                {
                    if (Major == -1) Major = value;
                    else if (Minor == -1) Minor = value;
                    else Revision = value;
                }
            });
        }

        public static string GetLicenseTitle(int ltype)
        {
            // Any unlisted code maps to Undefined.
            return ltype switch
            {
                1 => "Educational",
                2 => "Student",
                3 => "Student Design Kit",
                4 => "Personal Edition",
                5 => "Office",
                8 => "Maker",
                6 => "Professional",
                7 => "Premium",
                0 => "Standard",
                9 => "Ultimate",
                _ => "Undefined",
            };
        }
    }
}
