/*
 * Holds static handlers and helpers shared by the WPF user interface. The toggle handler reads an
 * MCUIControlTag from a clicked button, whose Data is a two-tab TabControl. It selects the tab
 * whose tag matches the button's identifier, then gives the button the other tab's identifier, so
 * the next click selects the opposite tab. LoadBrowserDependencies points WebView2 at the native
 * loader folder for the running process architecture, once per process. Errors in these handlers
 * are logged through the application client's logger instead of being rethrown.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using Microsoft.Win32;
using System;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface
{
    public class UIStaticFunctions
    {
        /// <summary>
        /// Set after the first pass of LoadBrowserDependencies, so later calls return at once.
        /// </summary>
        private static bool isBrowserDependenciesLoaded { get; set; } = false;
        /// <summary>
        /// Being async void, this handler must catch everything itself, because no caller can
        /// observe the exception; failures are written to the log.
        /// </summary>
        public static async void OnToggleSectionChange(object sender, EventArgs e)
        {
            try
            {
                if (sender is Button btn)
                {
                    if (btn.Tag is MCUIControlTag controlTag)
                    {
                        if (controlTag.Data is TabControl tabControl)
                        {
                            // The swap below only alternates correctly with exactly two tabs: one
                            // is selected and the other becomes the button's next target.
                            if (tabControl.Items.Count != 2)
                            {
                                throw new Exception("TabControl must have exactly 2 TabItems to toggle between them.");
                            }
                            string previousSelectedSection = "";
                            foreach (TabItem tabItem in tabControl.Items)
                            {
                                if (tabItem.Tag is MCUIControlTag tagItem)
                                {
                                    // Example: tabs tagged "A" and "B", button tag "A": tab A is
                                    // selected and previousSelectedSection becomes "B".
                                    if (tagItem.Identifier == controlTag.Identifier) { tabControl.SelectedItem = tabItem; }
                                    else { previousSelectedSection = tagItem.Identifier; }
                                }
                            }

                            // Writing the other identifier back makes the same button alternate;
                            // in the example, its next click selects tab B.
                            controlTag.Identifier = previousSelectedSection;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(new Log { Name = "MCUI-SECTIONCHANGE", Category = LogCategory_e.Error, Value = ex.ToString() });
            }
        }

        /// <summary>
        /// Only the tag type checks and the error logging run here.
        /// </summary>
        public static async void OnSection2Click(object sender, EventArgs e)
        {
            try
            {
                if (sender is Button btn)
                {
                    if (btn.Tag is MCUIControlTag controlTag)
                    {

                    }
                }
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(new Log { Name = "MCUI-LOADINITIALSEC", Category = LogCategory_e.Error, Value = ex.ToString() });
            }
        }
        public static async Task LoadBrowserDependencies()
        {
            if (isBrowserDependenciesLoaded)
            {
                return;
            }

            try
            {
                var baseFolder = System.IO.Path.Combine(CGenerals.AppDirLocation, "runtimes"); // Your runtimes folder

                // The loader folder follows the process architecture, not the OS, so a 32-bit
                // process on 64-bit Windows loads from win-x86.
                switch (RuntimeInformation.ProcessArchitecture)
                {
                    case Architecture.X86:
                        Microsoft.Web.WebView2.Core.CoreWebView2Environment.SetLoaderDllFolderPath(System.IO.Path.Combine(baseFolder, "win-x86", "native"));
                        break;

                    case Architecture.X64:
                        Microsoft.Web.WebView2.Core.CoreWebView2Environment.SetLoaderDllFolderPath(System.IO.Path.Combine(baseFolder, "win-x64", "native"));
                        break;

                    case Architecture.Arm64:
                        Microsoft.Web.WebView2.Core.CoreWebView2Environment.SetLoaderDllFolderPath(System.IO.Path.Combine(baseFolder, "win-arm64", "native"));
                        break;
                    // Other architectures get only a log entry; no loader path is set.
                    default:
                        await MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(new Log { Name = "MCUI-WEBVIEW2-UNSUPPORTED-LOAD",
                            Category = LogCategory_e.Error, Value = $"Unsupported Process Architecture: {RuntimeInformation.ProcessArchitecture}" });
                        break;
                }

                // Also reached after the unsupported-architecture branch, so that case is not
                // retried; only an exception leaves the flag false.
                isBrowserDependenciesLoaded = true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(new Log
                {
                    Name = "MCUI-WEBVIEW2-EXCEPTION-LOAD",
                    Category = LogCategory_e.Error,
                    Value = ex.ToString()
                });
            }
        }

        /// <summary>
        /// The ?. guards only a null APPINSTANCE; the as cast yields null when the UI element is
        /// not a WpfInterface.
        /// </summary>
        public static WpfInterface MainInstance => (MCContext.APPINSTANCE?.USERINTERFACE.GetUIElement() as WpfInterface);
    }
}
