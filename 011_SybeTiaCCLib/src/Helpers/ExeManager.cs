using System.IO;
using System.Diagnostics;

namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Starts the product's programs, which lie beside this library as SybeTia.&lt;name&gt;.exe.
    /// Under Mono an exe is started through the mono runtime.
    /// </summary>
    public static class ExeManager
    {
        private static bool IsMono => Type.GetType("Mono.Runtime") != null;

        public static string GetServicePath() => CGenerals.AppDirLocation;

        public static string GetUpdateFollowUpPath() => CGenerals.AppDirLocation;

        /// <summary>
        /// Starts SybeTia.&lt;appName&gt;.exe with the arguments followed by the extra ones.
        /// </summary>
        public static Process? ExecuteAppByName(string appName, string[]? args = null, params string[]? extraArgs)
        {
            var exe = Path.Combine(CGenerals.AppDirLocation, $"SybeTia.{appName}.exe");
            var allArgs = (args ?? []).Concat(extraArgs ?? []).Select(Quote);
            return ExecuteAppByPathAndGetProcess(exe, string.Join(" ", allArgs), [], CGenerals.AppDirLocation);
        }

        public static Process? ExecuteAppByPathAndGetProcess(string exePath, string arguments, string[] extraArgs, string workingDirectory)
        {
            var allArgs = string.Join(" ", new[] { arguments }.Concat(extraArgs.Select(Quote)).Where(a => !string.IsNullOrEmpty(a)));
            var startInfo = IsMono
                ? new ProcessStartInfo("mono", $"{Quote(exePath)} {allArgs}")
                : new ProcessStartInfo(exePath, allArgs);
            startInfo.WorkingDirectory = workingDirectory;
            startInfo.UseShellExecute = false;
            return Process.Start(startInfo);
        }

        private static string Quote(string arg) => arg.Contains(' ') ? $"\"{arg}\"" : arg;
    }
}
