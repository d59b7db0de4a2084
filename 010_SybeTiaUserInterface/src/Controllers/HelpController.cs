using Newtonsoft.Json;
using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Helpers;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// The web help, shown in the shared WebView2. The tools' info buttons navigate it to a page
    /// relative to the help endpoint.
    /// </summary>
    internal class HelpController : IMCUI_HelpController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        public string SearchText { get; set; } = string.Empty;

        public string OpenedUrl { get; set; } = StorageManager.Instance.CONFIGS.HELP_ENDPOINT;

        public string Title => LocalesManager.CurrentLocale.SECTIONS.HELP.TITLE;

        public async Task<bool> ApplyFilter(object filter)
        {
            return true;
        }

        /// <summary>
        /// Gives the help pages the session token, as the site reads it from localStorage.authToken.
        /// </summary>
        public void MyWeb_CoreWebView2_WebResourceRequested(object sender, object e)
        {
            if (sender is Microsoft.Web.WebView2.Core.CoreWebView2 core2 &&
                StorageManager.Instance.AUTH.CurrentDevice.SessionContext.TryGetValue("Bearer", out string token))
            {
                core2.ExecuteScriptAsync($@"localStorage.setItem('authToken',{JsonConvert.ToString(token)});");
            }
        }

        /// <summary>
        /// The link is taken relative to the help endpoint, with the parameters as its query. While
        /// help is the open section the browser goes there at once; otherwise the next OnOpen does.
        /// </summary>
        public async Task NavigationChangeRequest(MCUINavigationChangeRequest request)
        {
            string query = string.Join("&", request.GetParameters.Select(p => $"{Uri.EscapeDataString(p.Key)}={Uri.EscapeDataString(p.Value)}"));
            OpenedUrl = new Uri(new Uri(StorageManager.Instance.CONFIGS.HELP_ENDPOINT), request.RelativeLink).ToString()
                + (query.Length > 0 ? "?" + query : string.Empty);

            if (SharedWebView2Manager.GetActiveController() == this)
                await SharedWebView2Manager.NavigateToUrlAsync(OpenedUrl);
        }

        public Task<bool> OnOpen()
        {
            return SharedWebView2Manager.SwitchToControllerAsync(Sections_e.Help);
        }

        public void Dispose()
        {
        }
    }
}
