using Microsoft.Web.WebView2.Wpf;
using SybeTia.UserInterface.Helpers;
using System;
using System.Windows.Controls;

namespace SybeTia.UserInterface
{
    /// <summary>
    /// Shows one web page in a WebView2 on the shared browser environment (the inner-view window's
    /// content).
    /// </summary>
    public class AppInnerView : UserControl
    {
        private readonly WebView2 browser = new WebView2();

        public AppInnerView(string url)
        {
            Content = browser;
            // Not awaited, so the page is set only after the shared environment is ready.
            InitializeAsync(url);
        }

        async void InitializeAsync(string url)
        {
            try
            {
                var env = await SharedWebView2Manager.GetOrCreateSharedEnvironmentAsync();
                await browser.EnsureCoreWebView2Async(env);
                browser.Source = new Uri(url);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine(ex);
            }
        }
    }
}
