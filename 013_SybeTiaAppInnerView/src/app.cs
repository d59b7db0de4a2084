/*
 * Starts the application by creating and showing the main window with a null title, so the window
 * falls back to the default app title.
 */
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface;
using System.Diagnostics.CodeAnalysis;
using System.Security;
using System.Windows;

namespace SybeTia.AppInnerView
{
    public partial class App : Application
    {
        protected override void OnStartup(StartupEventArgs e)
        {
            base.OnStartup(e);
            MainWindow = new MCAppInnerView(null);
            MainWindow.Show();
        }
    }
}
