using System.IO;
using Microsoft.Win32;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CCLib.Const;
using SybeTia.CLib;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SolidWorks.Interop.swconst;
using System.Diagnostics;

namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Application-wide values and helpers of the client side.
    /// </summary>
    public class CGenerals : GeneralsBase
    {
        public const string AppTitle = AppName;

        /// <summary>
        /// Installed version, read from the installation's registry entry.
        /// </summary>
        public static MCVersionBase AppVersion { get; } = RegManager.GetAppVersion();

        /// <summary>
        /// Folder of the running program's files.
        /// </summary>
        public static string AppDirLocation => Path.GetDirectoryName(typeof(CGenerals).Assembly.Location)!;

        /// <summary>
        /// Per-user data folder (logs, tool configurations).
        /// </summary>
        public static string AppDataFolder => Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppName)).FullName;

        public static MCAppInstanceType_e CurrentBridgeType { get; set; } = MCAppInstanceType_e.None;

        public static Models.Device CurrentDevice => StorageManager.Instance.AUTH.CurrentDevice;

        public static Sections_e DefaultSection { get; set; } = Sections_e.Tools;

        public static KeyValuePair<Sections_e, string> DefaultSectionIdentifier { get; set; }

        private static readonly int[] IconSizes = { 20, 32, 40, 64, 96, 128 };

        private static string IconsFolder => Path.Combine(AppDataFolder, "Icons");

        /// <summary>
        /// Opens a URL or a file with the program the system has for it.
        /// </summary>
        public static void openProcessUrlOrPath(string urlOrPath)
        {
            Process.Start(new ProcessStartInfo(urlOrPath) { UseShellExecute = true });
        }

        /// <summary>
        /// Icon file per size: white logos for a dark interface, black ones otherwise.
        /// </summary>
        public static Dictionary<int, string> GenerateIconPathsAccordingToPreferences(swInterfaceBrightnessTheme_e theme)
        {
            var colour = theme == swInterfaceBrightnessTheme_e.swInterfaceBrightnessTheme_Dark ? "white" : "black";
            return IconSizes.ToDictionary(size => size, size => Path.Combine(IconsFolder, $"logo_sybetia_{colour}_{size}x.png"));
        }

        /// <summary>
        /// The toast logo, following the Windows apps' light or dark theme.
        /// </summary>
        public static string GetLogoPathByTheme()
        {
            var lightTheme = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Windows\CurrentVersion\Themes\Personalize")?.GetValue("AppsUseLightTheme");
            var path = Path.Combine(IconsFolder, $"logo_sybetia_{(lightTheme is int light && light == 0 ? "white" : "black")}_128x.png");
            if (!File.Exists(path)) CopyAppIcons();
            return path;
        }

        /// <summary>
        /// Writes the logo resources as files in the icons folder.
        /// </summary>
        public static void CopyAppIcons()
        {
            Directory.CreateDirectory(IconsFolder);
            foreach (var colour in new[] { "black", "white" })
                foreach (var size in IconSizes)
                {
                    var name = $"logo_sybetia_{colour}_{size}x";
                    if (GeneralAppIcons.ResourceManager.GetObject(name) is byte[] bytes)
                        File.WriteAllBytes(Path.Combine(IconsFolder, name + ".png"), bytes);
                }
        }
    }
}
