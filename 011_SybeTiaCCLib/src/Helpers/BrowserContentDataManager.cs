using System.IO;
namespace SybeTia.CCLib.Helpers
{
    /// <summary>
    /// Where the embedded browser keeps its per-user data.
    /// </summary>
    public static class BrowserContentDataManager
    {
        public static string GetBrowserDataFolder() => Path.Combine(CGenerals.AppDataFolder, "WebView2");
    }
}
