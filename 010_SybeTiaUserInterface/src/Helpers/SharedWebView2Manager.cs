/*
 * Keeps one WebView2 control and one CoreWebView2 environment for the whole application, and lets
 * several sections share them by swapping the active IMCUIWebController. GetTabView builds the
 * grid that holds a title and the browser. EnsureSharedWebViewInitializedAsync creates the
 * control's core on the shared environment. SwitchToControllerAsync stops the current page, saves
 * the URL of the section being left, sets the new title and navigates to the new section's URL.
 * Every web resource request is forwarded to the active controller, and CleanupAllAsync disposes
 * the control and resets the environment under its lock.
 */
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.Wpf;
using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using System.Collections.Concurrent;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Threading;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Helpers
{
    /// <summary>
    /// WebView2 compartido entre todos los módulos (Posts, Trainings, Webinars).
    /// Solo una instancia de WebView2 para toda la aplicación.
    /// 
    /// NOTAS IMPORTANTES:
    /// 1. Solo un singleton permitido por user data folder
    /// 2. Si se crean múltiples instancias, llamar a GetOrCreateSharedEnvironmentAsync() compartido
    /// </summary>
    public static class SharedWebView2Manager
    {
        /// <summary>
        /// Created once by GetOrCreateSharedEnvironmentAsync and reused for the core; it is set
        /// back to null in CleanupAllAsync.
        /// </summary>
        private static CoreWebView2Environment? _sharedEnvironment;
        private static string? _sharedDataFolder;

        /// <summary>
        /// Created lazily by GetSharedWebView; its CoreWebView2 stays null until
        /// EnsureSharedWebViewInitializedAsync completes.
        /// </summary>
        private static WebView2? _sharedWebView;
        /// <summary>
        /// The controller whose section is showing; it receives forwarded resource requests, and
        /// NavigateToUrlAsync updates its OpenedUrl.
        /// </summary>
        private static IMCUIWebController? _activeController;
        /// <summary>
        /// Built once by GetTabView and reused afterwards; SwitchToControllerAsync writes the
        /// section title into the label.
        /// </summary>
        private static Grid _view;
        private static Label _lblTitle;
        public static Grid GetTabView()
        {
            try
            {
                // The grid is built only once, so the detach step below runs only on the first
                // build.
                if (_view != null)
                {
                    return _view;
                }

                _view = new Grid();

                //Title row
                _view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
                //Browser row
                _view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });


                _lblTitle = new Label
                {
                    Name = "lblBrowserTitle",
                    FontWeight = FontWeights.Bold,
                    FontSize = 24,
                    Content = CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.POSTS.TITLE
                };

                Grid.SetRow(_lblTitle, 0);

                var webView = GetSharedWebView();
                // A WPF element can have only one parent, so the control is removed from any Grid
                // that already holds it before it is added here.
                var oldParent = webView.Parent as Grid;
                if (oldParent != null)
                {
                    oldParent.Children.Remove(webView);
                }

                Grid.SetRow(webView, 1);

                _view.Children.Add(_lblTitle);
                _view.Children.Add(_sharedWebView);



                return _view;
            }
            catch (Exception ex)
            {
                // Any exception returns null; _view keeps whatever was already assigned, and the
                // next call returns that instance.
                return null;
            }

        }

        public static async Task<CoreWebView2Environment?> GetOrCreateSharedEnvironmentAsync(CancellationToken cancellationToken = default)
        {
            // Fast path without the lock. The second null check inside the lock stops two
            // concurrent callers from both creating an environment.
            if (_sharedEnvironment != null)
                return _sharedEnvironment;

            await _environmentLock.WaitAsync(cancellationToken);
            try
            {
                if (_sharedEnvironment == null)
                {
                    _sharedDataFolder = BrowserContentDataManager.GetBrowserDataFolder();
                    DirectoryInfo? folderInfo = null;                    
                    if (!Directory.Exists(_sharedDataFolder))
                    {
                        folderInfo = Directory.CreateDirectory(_sharedDataFolder);
                    }
                    else
                    {
                        folderInfo = new DirectoryInfo(_sharedDataFolder);
                    }

                    // Grants the current user full control, inherited by subfolders and files;
                    // NoPropagateInherit limits that inheritance to the folder's direct children.
                    DirectorySecurity securityAccessFolder = folderInfo.GetAccessControl();

                    using (WindowsIdentity currentIdentity = WindowsIdentity.GetCurrent())
                    {
                        SecurityIdentifier? currentUserSid = currentIdentity.User;
                        if (currentUserSid != null)
                        {
                            securityAccessFolder.AddAccessRule(
                                new FileSystemAccessRule(
                                    currentUserSid,
                                    FileSystemRights.FullControl,
                                    InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                                    PropagationFlags.NoPropagateInherit,
                                    AccessControlType.Allow)
                            );

                            folderInfo.SetAccessControl(securityAccessFolder);
                        }
                    }
                    // Creating the environment inside the lock means concurrent callers wait and
                    // then receive the same instance tied to this data folder.
                    _sharedEnvironment = await CoreWebView2Environment.CreateAsync(
                        userDataFolder: _sharedDataFolder);

                }

                return _sharedEnvironment;
            }
            finally
            {
                // Released in finally, so a failed folder or environment step does not leave the
                // semaphore held for later callers.
                _environmentLock.Release();
            }
        }

        public static WebView2 GetSharedWebView()
        {
            if (_sharedWebView == null)
            {
                _sharedWebView = new WebView2
                {
                    Name = "SharedWebBrowser"
                };
            }

            return _sharedWebView;
        }

        /// <summary>
        /// Registra un controlador web para una sección específica
        /// </summary>
        public static void RegisterWebController(CLib.Const.Sections_e section, IMCUIWebController controller)
        {
            // The indexer replaces any controller already registered for the same section.
            _webControllers[section] = controller;
        }
        public static async Task<bool> NavigateToUrlAsync(string url)
        {
            if (_sharedWebView?.CoreWebView2 == null)
                return false;

            // Serializes navigations, so each Navigate call is paired with its own completion
            // handler and result.
            await _navigationLock.WaitAsync();
            try
            {
                // The local NavigationCompletedHandler completes this with the navigation's
                // success flag, so the method returns only after the page finishes.
                var tcs = new TaskCompletionSource<bool>();

                // Asegurar que el CoreWebView2 no esté pausado
                await MCContext.APPINSTANCE.USERINTERFACE.Dispatcher.InvokeAsync(() =>
                {
                    // Suscribirse al evento de finalización
                    _sharedWebView.CoreWebView2.NavigationCompleted += NavigationCompletedHandler;

                    // Asegurar que no esté pausado
                    _sharedWebView.CoreWebView2.Resume();

                    // Navegar a la URL
                    _sharedWebView.CoreWebView2.Navigate(url);
                }
                );
                // Esperar a que la navegación complete
                var result = await tcs.Task;

                // Stores Source rather than the requested url, so a redirect target is what the
                // controller keeps.
                if (_activeController != null)
                {
                    _activeController.OpenedUrl = _sharedWebView.CoreWebView2.Source;
                }
                return result;

                void NavigationCompletedHandler(object? sender, CoreWebView2NavigationCompletedEventArgs args)
                {
                    // The handler removes itself before completing the task, so it runs once and
                    // later navigations cannot complete this tcs again.
                    _sharedWebView.CoreWebView2.NavigationCompleted -= NavigationCompletedHandler;
                    tcs.SetResult(args.IsSuccess);
                }
            }
            catch (Exception ex)
            {
                return false;
            }
            finally
            {
                _navigationLock.Release();
            }
        }

        public static async Task<bool> SwitchToControllerAsync(CLib.Const.Sections_e section)
        {
            // Unknown sections return false and leave the active controller unchanged.
            if (!_webControllers.TryGetValue(section, out var controller))
                return false;

            // If the control has not been created yet, initialization returns false and core2
            // stays null, so only the controller swap below happens.
            if (_sharedWebView?.CoreWebView2 == null)
                await EnsureSharedWebViewInitializedAsync();

            var core2 = _sharedWebView?.CoreWebView2;
            if (core2 != null)
            {
                // Stops any load still in progress, on the UI thread, before the section changes.
                await MCContext.APPINSTANCE.USERINTERFACE.Dispatcher.InvokeAsync(() =>
                {
                    core2.Stop();
                });
            }

            // Saves the position of the section being left: when the browser is still on the same
            // scheme, host and port as that section's OpenedUrl, the current Source becomes its
            // new OpenedUrl, so switching back returns to that page. If the user has left that
            // base, OpenedUrl keeps its earlier value.
            if (_activeController != null && core2 != null)
            {
                var currentWebViewUrl = core2.Source;
                if (!string.IsNullOrEmpty(currentWebViewUrl))
                {
                    if (!string.IsNullOrEmpty(_activeController.OpenedUrl))
                    {
                        if (IsUrlFromSameBase(currentWebViewUrl, _activeController.OpenedUrl))
                        {
                            _activeController.OpenedUrl = currentWebViewUrl;
                            _activeController = null;
                        }
                    }
                }
            }


            // The new controller becomes active before navigation, so forwarded requests and the
            // OpenedUrl update in NavigateToUrlAsync go to it.
            _activeController = controller;
            
            if (core2 != null)
            {              

                string currentUrl = core2.Source;

                string? sectionUrlToLoad = controller.OpenedUrl;

                // An empty title collapses the label.
                if (string.IsNullOrEmpty(controller.Title))
                {
                    _lblTitle.Visibility = Visibility.Collapsed;
                }
                else
                {
                    _lblTitle.Visibility = Visibility.Visible;
                    _lblTitle.Content = controller.Title;
                }
                // Navigates only when the section has a URL that differs, ignoring case, from the
                // one showing; an equal URL keeps the current page without reloading.
                if (!string.IsNullOrEmpty(sectionUrlToLoad) &&
                !string.Equals(currentUrl, sectionUrlToLoad, StringComparison.OrdinalIgnoreCase))
                {
                    await NavigateToUrlAsync(sectionUrlToLoad);
                }
                else if (string.IsNullOrEmpty(currentUrl) && !string.IsNullOrEmpty(sectionUrlToLoad))
                {
                    await NavigateToUrlAsync(sectionUrlToLoad);
                }
                
            }
            return true;
        }

        private static void AttachWebResourceRequestHandler()
        {
            if (_sharedWebView?.CoreWebView2 == null || _isWebResourceHandlerAttached)
                return;

            // The "*" filter with All contexts makes every request raise WebResourceRequested; the
            // flag stops a second subscription.
            _sharedWebView.CoreWebView2.AddWebResourceRequestedFilter(
                "*",
                CoreWebView2WebResourceContext.All);

            _sharedWebView.CoreWebView2.WebResourceRequested += OnWebResourceRequested;
            _isWebResourceHandlerAttached = true;
        }

        /// <summary>
        /// Delega el evento WebResourceRequested al controlador activo
        /// </summary>
        private static void OnWebResourceRequested(object? sender, CoreWebView2WebResourceRequestedEventArgs e)
        {
            try
            {
                // With no active controller, the request is left unmodified and proceeds normally.
                // Exceptions from the controller are swallowed here.
                if (_activeController != null)
                {
                    _activeController.MyWeb_CoreWebView2_WebResourceRequested(sender, e);
                }
            }
            catch (Exception ex)
            {
                // Silent catch para evitar cascadas de errores
            }
        }
        public static async Task<bool> EnsureSharedWebViewInitializedAsync(CancellationToken cancellationToken = default)
        {
            // GetSharedWebView must have run first; without the control, this returns false.
            if (_sharedWebView == null)
                return false;

            // Si ya está inicializado, retornar
            if (_sharedWebView.CoreWebView2 != null)
                return true;

            try
            {
                // IMPORTANTE: Usar environment compartido
                var env = await GetOrCreateSharedEnvironmentAsync(cancellationToken);

                // Binds the control to the shared environment; the settings below are applied only
                // on this first initialization.
                await _sharedWebView.EnsureCoreWebView2Async(env);

                // Configurar settings
                _sharedWebView.CoreWebView2.Settings.AreDevToolsEnabled = false;
                _sharedWebView.CoreWebView2.Settings.AreDefaultContextMenusEnabled = false;
                _sharedWebView.CoreWebView2.Settings.IsStatusBarEnabled = false;

                // Adjuntar handler de recursos
                AttachWebResourceRequestHandler();

                return true;
            }
            catch
            {
                return false;
            }
        }

        public static IMCUIWebController? GetActiveController()
        {
            return _activeController;
        }

        public static string? GetCurrentUrl()
        {
            return _sharedWebView?.CoreWebView2?.Source;
        }

        /// <summary>
        /// Uri fills in default ports, so an https address with no port and one with :443 count as
        /// the same base. Relative or malformed strings throw and give false.
        /// </summary>
        private static bool IsUrlFromSameBase(string url1, string url2)
        {
            try
            {
                var uri1 = new Uri(url1);
                var uri2 = new Uri(url2);                               
                return uri1.Scheme == uri2.Scheme &&
                       uri1.Host == uri2.Host &&
                       uri1.Port == uri2.Port;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Cleanup: limpia todos los recursos
        /// Llamar al cerrar la aplicación
        /// </summary>
        public static async Task CleanupAllAsync()
        {
            // The core is unsubscribed and stopped before the control is disposed. The environment
            // is cleared last, under its lock, so the reset cannot run at the same time as a
            // creation.
            if (_sharedWebView != null)
            {
                try
                {
                    if (_sharedWebView.CoreWebView2 != null)
                    {
                        // Desuscribirse del evento
                        _sharedWebView.CoreWebView2.WebResourceRequested -= OnWebResourceRequested;
                        _sharedWebView.CoreWebView2.Stop();
                    }

                    _sharedWebView.Dispose();
                    _sharedWebView = null;
                }
                catch
                {
                    // Silent catch
                }
            }

            // Limpiar estado
            _webControllers.Clear();
            _activeController = null;
            // Reset so that after a new initialization the resource handler is attached again.
            _isWebResourceHandlerAttached = false;

            await _environmentLock.WaitAsync();
            try
            {
                _sharedEnvironment = null;
                _sharedDataFolder = null;
            }
            finally
            {
                _environmentLock.Release();
            }
        }

        // Locks para evitar race conditions
        private static readonly SemaphoreSlim _environmentLock = new(1, 1);
        /// <summary>
        /// With a count of 1, each semaphore works as a mutex that can be awaited; the environment
        /// lock also guards the reset in CleanupAllAsync.
        /// </summary>
        private static readonly SemaphoreSlim _navigationLock = new(1, 1);

        // Diccionario para almacenar controladores por sección
        private static readonly ConcurrentDictionary<CLib.Const.Sections_e, IMCUIWebController> _webControllers = new();

        /// <summary>
        /// Set by AttachWebResourceRequestHandler, so the filter and handler are added only once.
        /// </summary>
        private static bool _isWebResourceHandlerAttached = false;
    }
}
