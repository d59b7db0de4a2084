/*
 * Shows the chat-bot section inside a browser view shared by several sections: opening the section
 * asks SharedWebView2Manager to switch to it. Filtering always reports success with no effect, and
 * the web-resource handler ignores its arguments.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Helpers;

namespace SybeTia.UserInterface.Controllers
{
    internal class SolidCAMBotController : IMCUI_SolidCAMBotController
    {
        public SolidCAMBotController()
        {

        }

        public Guid Identifier { get; set; } = Guid.NewGuid();

        public string SearchText { get; set; } = string.Empty;

        private bool _isLoaded;

        public string OpenedUrl { get; set; } = "https://www.solidcamchat.com/";

        public string Title => string.Empty;

        private bool _disposed;

        /// <summary>
        /// The _disposed flag makes repeat calls return at once, and the empty catch means the flag
        /// is still set even if SuppressFinalize throws.
        /// </summary>
        public void Dispose()
        {
            if (_disposed)
                return;

            try
            {
                GC.SuppressFinalize(this);
            }
            catch
            {
            }

            _disposed = true;
        }

        public async Task<bool> ApplyFilter(object filter)
        {
            return true;
        }

        public void MyWeb_CoreWebView2_WebResourceRequested(object sender, object e)
        {
        }

        /// <summary>
        /// Opening the page switches the shared browser view to the SolidCAMChatBot section, and the
        /// result of that switch is what OnOpen returns.
        /// </summary>
        public Task<bool> OnOpen()
        {
            return SharedWebView2Manager.SwitchToControllerAsync(Sections_e.SolidCAMChatBot);
        }
    }
}
