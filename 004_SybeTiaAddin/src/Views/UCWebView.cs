/*
 * A user control filled by a WebView2 browser. It is initialized on the shared WebView2
 * environment that MCAddin cleans up when it unloads, and then it navigates to a fixed page.
 */
using SybeTia.CCLib.Helpers;
using SybeTia.UserInterface.Helpers;
using Microsoft.Web.WebView2.WinForms;
using Microsoft.Web.WebView2.Core;
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Windows.Forms.Layout;

namespace SybeTia.Addin.Views
{
    [Guid("43648546-8F2F-4811-9B85-82B2B1DDEBD7")]
    public class UCWebView : UserControl
    {
        
        public WebView2 browser;

        public UCWebView()
        {
            this.browser = new WebView2()
            {
                Dock = DockStyle.Fill
            };
            this.Controls.Add(browser);
            InitializeAsync();
        }

        /// <summary>
        /// Starts from the constructor as async void. Source is set only after
        /// EnsureCoreWebView2Async completes, and any failure goes to debug output and leaves the
        /// browser blank.
        /// </summary>
        async void InitializeAsync()
        {
            try
            {
                var env = await SharedWebView2Manager.GetOrCreateSharedEnvironmentAsync();
                await browser.EnsureCoreWebView2Async(env);
                browser.Source = new Uri("https://cloudpanel.example");
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine(ex);
            }
        }

        private void InitializeComponent()
        {
        }
    }
}
