/*
 * Hosts an inner app view in a window whose target URL and display mode come from the command
 * line. The first argument after the program path is the URL, and a second argument of "full-mode"
 * maximizes the window. On load, the URL is checked with TrustedUrlValidator. An untrusted or
 * malformed URL shows an error and closes the window, and a missing URL closes it silently. Only a
 * trusted URL gets an AppInnerView placed in AppContent.
 */
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface;
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.AppInnerView
{
    public partial class MCAppInnerView : Window
    {
        private readonly string[] Args;
        public MCAppInnerView(string? Title)
        {
            // Element 0 is the executable path, so the URL and the mode flag are read from indices
            // 1 and 2.
            Args = Environment.GetCommandLineArgs();

            InitializeComponent();
            base.Title = Title ?? CGenerals.AppTitle;
        }

        private string BaseUrl
        {
            get
            {
                try
                {
                    return Args[1];
                }
                catch (Exception ex)
                {
                    // With no URL argument the window closes here; the getter runs again on every
                    // access, so each read repeats this.
                    Close();
                    return string.Empty;
                }
            }
        }

        private bool OpenFullScreen
        {
            get
            {
                try
                {
                    // Any other value, or no second argument, leaves the window in normal state.
                    return Args[2] == "full-mode";
                }
                catch (Exception ex)
                {
                    return false;
                }
            }
        }

        private async void Window_Loaded(object sender, RoutedEventArgs e)
        {
            await Load();
        }

        public async Task Load()
        {
            // Close does not end this method, so the trust check below runs again to keep
            // AppInnerView from being built once the window has closed.
            ValidateAndClose();
            if (!IsAllowedUrl(BaseUrl))
                return;
            AppContent.Content = new UserInterface.AppInnerView(BaseUrl);
            if (OpenFullScreen)
                WindowState = WindowState.Maximized;
            else
                WindowState = WindowState.Normal;
        }

        private static bool IsAllowedUrl(string url)
        {
            try
            {
                // An empty URL is rejected before the validator runs, and a UriFormatException
                // from it also counts as not allowed.
                return !string.IsNullOrEmpty(url) && TrustedUrlValidator.IsTrusted(url);
            }
            catch (UriFormatException)
            {
                return false;
            }
        }

        private void ValidateAndClose()
        {
            if (!string.IsNullOrEmpty(BaseUrl))
            {
                try
                {
                    if (!TrustedUrlValidator.IsTrusted(BaseUrl))
                    {
                        MessageBox.Show("Invalid domain. Only trusted VALRITOR endpoints are allowed. " + BaseUrl, "Domain Restriction", MessageBoxButton.OK, MessageBoxImage.Error);
                        Close();
                    }
                }
                catch (UriFormatException)
                {
                    MessageBox.Show("Invalid URL format.", "URL Error", MessageBoxButton.OK, MessageBoxImage.Error);
                    Close();
                }
            }
            else
            {
                // A missing URL closes the window without a message.
                Close();
                return;
            }
        }
    }
}
