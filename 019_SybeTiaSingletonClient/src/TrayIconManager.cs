/*
 * Shows a Windows tray icon with a read-only status menu and a few action items, running WinForms
 * on a dedicated STA thread. Callers on any thread push status through the Update methods into
 * TrayIconViewModel. Each change event from the view model marshals UpdateMenuItems onto the tray
 * thread through the context menu's Invoke. Action items send ArautoMessage events through the
 * mediator and report failures as balloon tips or log entries. The constructor starts the thread
 * and, off that thread, waits for a completion source that is set once the icon and menu exist,
 * then refreshes the menu. Dispose tears down the icon and menu and ends the message loop on the
 * tray thread.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Toolkit.Uwp.Notifications;
using SybeTia.CLib.Const;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Helpers;
using SybeTia.CLib;
using SybeTia.CLib.Helpers;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib;

namespace SybeTia.SingletonClient
{
    public class TrayIconManager : IDisposable
    {
        /// <summary>
        /// Created on the tray thread in RunTrayIcon and null until then; while it is null,
        /// InvokeOnUIThread drops every action.
        /// </summary>
        private NotifyIcon? _notifyIcon;
        private ContextMenuStrip? _contextMenu;
        private readonly IArautoMediator _mediator;
        /// <summary>
        /// Set by Dispose after teardown has been queued. InvokeOnUIThread and the tooltip and
        /// balloon lambdas check it before touching the icon.
        /// </summary>
        private bool _isDisposed;
        private Thread? _uiThread;
        /// <summary>
        /// RunTrayIcon completes it with true once the menu is attached, or faults it if setup
        /// throws. RunContinuationsAsynchronously keeps the awaiting continuation from running
        /// inline on the tray thread, where it would delay Application.Run.
        /// </summary>
        private readonly TaskCompletionSource<bool> _initComplete = new(TaskCreationOptions.RunContinuationsAsynchronously);
        /// <summary>
        /// Holds the displayed state. Its PropertyChanged event is the only trigger for menu
        /// refreshes apart from the first refresh after startup.
        /// </summary>
        private readonly TrayIconViewModel _viewModel;

        // Context menu items
        private ToolStripMenuItem? _deviceStatusMenuItem;
        /// <summary>
        /// The status items are kept as fields so UpdateMenuItems can rewrite their text later. The
        /// Logs, Open App and About items are locals because their text never changes.
        /// </summary>
        private ToolStripMenuItem? _runningInstancesMenuItem;
        private ToolStripMenuItem? _arautoConnectionMenuItem;
        private ToolStripMenuItem? _passavanteServerMenuItem;
        private ToolStripMenuItem? _pendingMessagesMenuItem;
        private ToolStripMenuItem? _restartServiceMenuItem;

        /// <summary>
        /// Throws ArgumentNullException for a null mediator. The view-model handler is attached
        /// before the thread starts, so updates made during startup still reach InvokeOnUIThread,
        /// which drops them until the icon exists.
        /// </summary>
        public TrayIconManager(IArautoMediator mediator)
        {
            _mediator = mediator ?? throw new ArgumentNullException(nameof(mediator));
            _viewModel = new TrayIconViewModel();
            _viewModel.PropertyChanged += OnViewModelPropertyChanged;

            // Create a dedicated STA thread for the WinForms message loop
            _uiThread = new Thread(RunTrayIcon)
            {
                IsBackground = true,
                Name = "TrayIconThread"
            };

            // WinForms controls and message boxes need a single-threaded apartment, and
            // SetApartmentState must be called before Start. Because the thread is a background
            // thread, it does not keep the process alive.
            _uiThread.SetApartmentState(ApartmentState.STA);
            _uiThread.Start();

            // Update the menu once the UI thread has finished initialization
            _ = InitializeAfterUiThreadReadyAsync();
        }

        /// <summary>
        /// Thread body. It builds the icon and menu, signals readiness, then blocks in
        /// Application.Run until Application.ExitThread or Application.Exit ends the loop.
        /// </summary>
        private void RunTrayIcon()
        {
            try
            {
                // Create NotifyIcon
                _notifyIcon = new()
                {
                    Text = "SybeTia Service - Initializing",
                    Visible = true,
                    Icon = ImageProcessor.BytesToIcon(GeneralAppIcons.favicon)
                };

                // Build context menu
                _contextMenu = new ContextMenuStrip();
                // Create the menu's handle here so it is owned by this thread from the start.
                _ = _contextMenu.Handle;
                // BuildContextMenu dereferences _contextMenu, so the menu must be created before
                // this call.
                BuildContextMenu();
                _notifyIcon.ContextMenuStrip = _contextMenu;
                // A double-click only shows an informational balloon.
                _notifyIcon.DoubleClick += OnTrayIconDoubleClick;

                // Signal that initialization is complete
                _initComplete.TrySetResult(true);

                // Start the Windows Forms message loop
                Application.Run();
            }
            catch (Exception ex)
            {
                // Setup failures go only to debug output. Faulting the completion source releases
                // InitializeAfterUiThreadReadyAsync, which logs the failure and skips the first
                // refresh.
                Debug.WriteLine($"[TrayIcon] Error in tray icon thread: {ex.Message}");
                _initComplete.TrySetException(ex);
            }
        }

        /// <summary>
        /// Runs on whichever thread set the property. Every property triggers a full refresh,
        /// including ServiceStatus, which no menu item displays.
        /// </summary>
        private void OnViewModelPropertyChanged(object? sender, PropertyChangedEventArgs e)
        {
            InvokeOnUIThread(UpdateMenuItems);
        }

        /// <summary>
        /// Started without being awaited; its own catch keeps a setup fault from becoming an
        /// unobserved task exception.
        /// </summary>
        private async Task InitializeAfterUiThreadReadyAsync()
        {
            try
            {
                await _initComplete.Task.ConfigureAwait(false);
                InvokeOnUIThread(UpdateMenuItems);
            }
            catch (Exception ex)
            {
                Debug.WriteLine($"[TrayIcon] Error initializing after UI thread setup: {ex.Message}");
            }
        }

        /// <summary>
        /// Control.Invoke is synchronous, so a background caller blocks until the tray thread has
        /// run the action. Calls already on the tray thread, such as menu click handlers, run the
        /// action inline. Before initialisation or after Dispose, the action is silently dropped.
        /// Exceptions are written to debug output rather than rethrown.
        /// </summary>
        private void InvokeOnUIThread(Action action)
        {
            if (_notifyIcon == null || _isDisposed)
                return;

            try
            {
                // The context menu serves as the marshalling target because NotifyIcon is not a
                // Control, and the menu's handle was created on the tray thread.
                if (_contextMenu != null && _contextMenu.InvokeRequired)
                {
                    _contextMenu.Invoke(action);
                }
                else
                {
                    action();
                }
            }
            catch (Exception ex)
            {
                Debug.WriteLine($"[TrayIcon] Error invoking on UI thread: {ex.Message}");
            }
        }

        /// <summary>
        /// Adds the items in display order: five disabled status lines, a separator, Logs, another
        /// separator, then Open App, Restart Service and About. The status text is read from the
        /// view model's values at build time.
        /// </summary>
        private void BuildContextMenu()
        {
            // 1. Device Status (Logged-In / Guest / Obsolete / Not Logged)
            _deviceStatusMenuItem = new ToolStripMenuItem
            {
                Text = $"Status: {_viewModel.DeviceStatusText}",
                Enabled = false,
                Font = new Font(_contextMenu!.Font, System.Drawing.FontStyle.Bold),
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_status)
            };
            _contextMenu.Items.Add(_deviceStatusMenuItem);

            // 2. MCApp Running Instances
            _runningInstancesMenuItem = new ToolStripMenuItem
            {
                Text = $"Running Instances: {_viewModel.RunningAppInstances}",
                Enabled = false,
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_instances)
            };
            _contextMenu.Items.Add(_runningInstancesMenuItem);

            // 3. Arauto Connection Status
            _arautoConnectionMenuItem = new ToolStripMenuItem
            {
                Text = $"Arauto Hub: {(_viewModel.ArautoConnected ? "Connected" : "Disconnected")}",
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_arauto_sync),
                Enabled = false
            };
            _contextMenu.Items.Add(_arautoConnectionMenuItem);

            // 4. Passavante IPC Server Status
            _passavanteServerMenuItem = new ToolStripMenuItem
            {
                Text = $"Passavante: {(_viewModel.PassavanteServerActive ? "Active" : "Inactive")}",
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_passavante),
                Enabled = false
            };
            _contextMenu.Items.Add(_passavanteServerMenuItem);

            // 5. Pending Messages Count
            _pendingMessagesMenuItem = new ToolStripMenuItem
            {
                Text = $"Pending Messages: {_viewModel.PendingMessagesCount}",
                Enabled = false,
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_pending_messages)
            };
            _contextMenu.Items.Add(_pendingMessagesMenuItem);

            _contextMenu.Items.Add(new ToolStripSeparator());

            // 6. Open Logs Folder
            var openLogsItem = new ToolStripMenuItem
            {
                Text = "Logs",
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_log)
            };
            openLogsItem.Click += OnOpenLogs;
            _contextMenu.Items.Add(openLogsItem);

            _contextMenu.Items.Add(new ToolStripSeparator());

            // 7. Open App
            var newIssueItem = new ToolStripMenuItem
            {
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_openapp),
                Text = "Open App"
            };
            // Despite the local's name, this item is wired to OnOpenApp.
            newIssueItem.Click += OnOpenApp;
            _contextMenu.Items.Add(newIssueItem);

            // 8. Restart Service
            _restartServiceMenuItem = new ToolStripMenuItem
            {
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_restart),
                Text = "Restart Service"
            };
            _restartServiceMenuItem.Click += OnRestartService;
            _contextMenu.Items.Add(_restartServiceMenuItem);


            // 9. About
            var aboutItem = new ToolStripMenuItem
            {
                Text = "About",
                Image = ImageProcessor.ToImage(global::SybeTia.CCLib.Icons.icon_info)
            };
            aboutItem.Click += OnAbout;
            _contextMenu.Items.Add(aboutItem);
        }

        /// <summary>
        /// Must run on the tray thread. The null checks cover a refresh that arrives before
        /// BuildContextMenu has assigned the fields. Refreshed text appends ✓ or ✗, which the
        /// initial text built by BuildContextMenu does not have.
        /// </summary>
        private void UpdateMenuItems()
        {
            if (_deviceStatusMenuItem != null)
            {
                var statusText = $"Status: {_viewModel.DeviceStatusText}";
                _deviceStatusMenuItem.Text = statusText;
            }

            if (_runningInstancesMenuItem != null)
            {
                var instancesText = $"Running Instances: {_viewModel.RunningAppInstances}";
                _runningInstancesMenuItem.Text = instancesText;
            }

            // The tooltip refresh sits inside this block, so it also runs only once the Arauto
            // item exists.
            if (_arautoConnectionMenuItem != null)
            {
                var statusIndicator = _viewModel.ArautoConnected ? "✓" : "✗";
                var arautoHubText = $"Arauto Hub: {(_viewModel.ArautoConnected ? "Connected" : "Disconnected")} {statusIndicator}";
                _arautoConnectionMenuItem.Text = arautoHubText;

                // Update tray icon tooltip and color based on connection status
                UpdateTrayIconBasedOnStatus(_viewModel.ArautoConnected, _viewModel.PassavanteServerActive);
            }

            if (_passavanteServerMenuItem != null)
            {
                var statusIndicator = _viewModel.PassavanteServerActive ? "✓" : "✗";
                var passavanteText = $"Passavante: {(_viewModel.PassavanteServerActive ? "Active" : "Inactive")} {statusIndicator}";
                _passavanteServerMenuItem.Text = passavanteText;
            }

            if (_pendingMessagesMenuItem != null)
            {
                var messagesText = $"Pending Messages: {_viewModel.PendingMessagesCount}";
                _pendingMessagesMenuItem.Text = messagesText;
            }
        }

        private void OnTrayIconDoubleClick(object? sender, EventArgs e)
        {
            ShowBalloonTip("SybeTia Service", "Dashboard coming soon!", ToolTipIcon.Info);
        }

        /// <summary>
        /// An empty or missing path shows a warning balloon instead of launching Explorer. A failed
        /// launch shows an error balloon and writes to debug output.
        /// </summary>
        private void OnOpenLogs(object? sender, EventArgs e)
        {
            try
            {
                if (!string.IsNullOrEmpty(_viewModel.LogsFolderPath) && Directory.Exists(_viewModel.LogsFolderPath))
                {
                    Process.Start("explorer.exe", _viewModel.LogsFolderPath);
                }
                else
                {
                    ShowBalloonTip("Logs", "Logs folder not found", ToolTipIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                ShowBalloonTip("Error", "Failed to open logs folder", ToolTipIcon.Error);
                Debug.WriteLine($"[TrayIcon] Error opening logs: {ex.Message}");
            }
        }

        /// <summary>
        /// An async void handler, so every failure has to be caught here. A false Success and a
        /// thrown exception produce the same balloon.
        /// </summary>
        private async void OnNewIssue(object? sender, EventArgs e)
        {
            try
            {
                var newIssueMessage = new ArautoMessage
                {
                    EventName = "local:service:openNewIssue",
                    SenderName = "TrayIcon"
                };

                // ConfigureAwait(false) resumes on a pool thread; ShowBalloonTip then marshals
                // back to the tray thread through Invoke.
                var response = await _mediator.SendToServiceAsync(newIssueMessage).ConfigureAwait(false);
                if (!response.Success)
                {
                    ShowBalloonTip("Error", "Failed to open new issue form", ToolTipIcon.Error);
                }
            }
            catch (Exception ex)
            {
                ShowBalloonTip("Error", "Failed to open new issue form", ToolTipIcon.Error);
                Debug.WriteLine($"[TrayIcon] Error opening new issue: {ex.Message}");
            }
        }

        /// <summary>
        /// Failures are written to the service client's logger under the Information category
        /// before the balloon is shown, so a missing MCContext.SERVICE or CLIENT would throw from
        /// inside the handler.
        /// </summary>
        private async void OnOpenApp(object? sender, EventArgs e)
        {
            try
            {
                var openAppMessage = new ArautoMessage
                {
                    EventName = "local:service:openStandaloneApp",
                    SenderName = "TrayIcon"
                };

                var response = await _mediator.SendToServiceAsync(openAppMessage).ConfigureAwait(false);
                if (!response.Success)
                {
                    // The logged text falls back in order from ErrorMessage, to the response's
                    // ToString, to a fixed literal.
                    await MCContext.SERVICE!.CLIENT!.Logger.RegisterNewLog(response.ErrorMessage ?? response.ToString() ?? "no error message", "MC-SERVICE-TRAYICONMANAGER-OPENAPP-RESPONSE", LogCategory_e.Information);
                    ShowBalloonTip("Error", "Failed to open application", ToolTipIcon.Error);
                }
            }
            catch (Exception ex)
            {
                await MCContext.SERVICE!.CLIENT!.Logger.RegisterNewLog(ex.ToString(), "MC-SERVICE-TRAYICONMANAGER-OPENAPP", LogCategory_e.Information);
                ShowBalloonTip("Error", "Failed to open application", ToolTipIcon.Error);
            }
        }

        /// <summary>
        /// The confirmation box runs modally on the tray thread, and only a Yes answer sends the
        /// request. The success balloon means the mediator reported Success, not that the restart
        /// has finished.
        /// </summary>
        private async void OnRestartService(object? sender, EventArgs e)
        {
            try
            {
                // Confirm restart
                var result = MessageBox.Show(
                    "Are you sure you want to restart the SybeTia Service? Active connections may be interrupted.",
                    "Restart Confirmation",
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question);

                if (result != DialogResult.Yes)
                    return;

                var restartMessage = new ArautoMessage
                {
                    EventName = "local:service:restartService",
                    SenderName = "TrayIcon"
                };

                var response = await _mediator.SendToServiceAsync(restartMessage).ConfigureAwait(false);
                if (response.Success)
                {
                    ShowBalloonTip("Service Restarting", "SybeTia Service is restarting...", ToolTipIcon.Info);
                }
                else
                {
                    await MCContext.SERVICE!.CLIENT!.Logger.RegisterNewLog(response.ErrorMessage ?? response.ToString() ?? "no error message", "MC-SERVICE-TRAYICONMANAGER-RESTART-RESPONSE", LogCategory_e.Information);
                    ShowBalloonTip("Error", "Failed to restart service", ToolTipIcon.Error);
                }
            }
            catch (Exception ex)
            {
                await MCContext.SERVICE!.CLIENT!.Logger.RegisterNewLog(ex.ToString(), "MC-SERVICE-TRAYICONMANAGER-RESTART", LogCategory_e.Information);
                ShowBalloonTip("Error", "Failed to restart service", ToolTipIcon.Error);
            }
        }

        /// <summary>
        /// A failed response is shown as a "coming soon" notice rather than an error, and
        /// exceptions go only to debug output.
        /// </summary>
        private async void OnSettings(object? sender, EventArgs e)
        {
            try
            {
                // Request settings window from service
                var settingsMessage = new ArautoMessage
                {
                    EventName = "local:service:openSettings",
                    SenderName = "TrayIcon"
                };

                var response = await _mediator.SendToServiceAsync(settingsMessage).ConfigureAwait(false);
                if (!response.Success)
                {
                    ShowBalloonTip("Settings", "Settings feature coming soon", ToolTipIcon.Info);
                }
            }
            catch (Exception ex)
            {
                Debug.WriteLine($"[TrayIcon] Error opening settings: {ex.Message}");
            }
        }

        /// <summary>
        /// Shows a modal box on the tray thread with the version taken from CGenerals.AppVersion.
        /// </summary>
        private void OnAbout(object? sender, EventArgs e)
        {
            var version = CGenerals.AppVersion;

            MessageBox.Show(
                $"SybeTia Service\n" +
                $"Version: {version}\n\n" +
                $"© VALRITOR",
                "About SybeTia Service",
                MessageBoxButtons.OK,
                MessageBoxIcon.Information);
        }

        /// <summary>
        /// After Yes, Application.Exit closes the message loops, and Environment.Exit(0) then ends
        /// the whole process with exit code 0.
        /// </summary>
        private void OnExit(object? sender, EventArgs e)
        {
            var result = MessageBox.Show(
                "Are you sure you want to exit SybeTia Service?",
                "Exit Confirmation",
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question);

            if (result == DialogResult.Yes)
            {
                Application.Exit();
                Environment.Exit(0);
            }
        }

        // Public methods for updating status
        public TrayIconViewModel ViewModel => _viewModel;

        /// <summary>
        /// Each Update method only assigns a view-model property. Setters raise PropertyChanged
        /// only when the value differs, so repeating an identical status causes no menu refresh.
        /// </summary>
        public void UpdateServiceStatus(string status)
        {
            _viewModel.ServiceStatus = status;
        }

        public void UpdateArautoStatus(bool isConnected)
        {
            _viewModel.ArautoConnected = isConnected;
        }

        public void UpdateDeviceStatus(DeviceStatus_e status)
        {
            _viewModel.DeviceStatus = status;
        }

        public void UpdateRunningInstances(int count)
        {
            _viewModel.RunningAppInstances = count;
        }

        public void UpdatePendingMessagesCount(int count)
        {
            _viewModel.PendingMessagesCount = count;
        }

        public void UpdatePassavanteStatus(bool isActive)
        {
            _viewModel.PassavanteServerActive = isActive;
        }

        /// <summary>
        /// LogsFolderPath raises no change event; OnOpenLogs reads it at click time.
        /// </summary>
        public void SetLogsFolderPath(string path)
        {
            _viewModel.LogsFolderPath = path;
        }

        /// <summary>
        /// Called from UpdateMenuItems, which already runs on the tray thread, so InvokeOnUIThread
        /// runs the lambda inline. For example, a connected hub with an inactive IPC server sets
        /// the tooltip to "SybeTia Service - Hub✓ IPC✗".
        /// </summary>
        private void UpdateTrayIconBasedOnStatus(bool arautoHubConnected, bool passavanteActive)
        {
            InvokeOnUIThread(() =>
            {
                if (_notifyIcon != null && !_isDisposed)
                {
                    // Update tooltip with dual IPC status
                    var hubStatus = arautoHubConnected ? "Hub✓" : "Hub✗";
                    var passavanteStatus = passavanteActive ? "IPC✓" : "IPC✗";
                    _notifyIcon.Text = $"SybeTia Service - {hubStatus} {passavanteStatus}";
                }
            });
        }

        /// <summary>
        /// Callable from any thread. The timeout is in milliseconds, and the tip is dropped if the
        /// icon does not exist yet or has been disposed.
        /// </summary>
        public void ShowBalloonTip(string title, string text, ToolTipIcon icon = ToolTipIcon.Info, int timeout = 3000)
        {
            InvokeOnUIThread(() =>
            {
                if (_notifyIcon != null && !_isDisposed)
                {
                    _notifyIcon.ShowBalloonTip(timeout, title, text, icon);
                }
            });
        }

        /// <summary>
        /// The teardown lambda runs synchronously on the tray thread through Invoke, and ExitThread
        /// ends its Application.Run loop. The flag is set afterwards, so a second call returns
        /// early. If called before the icon exists, InvokeOnUIThread skips the teardown but the
        /// flag is still set.
        /// </summary>
        public void Dispose()
        {
            if (_isDisposed) return;

            InvokeOnUIThread(() =>
            {
                if (_notifyIcon != null)
                {
                    _notifyIcon.Visible = false;
                    _notifyIcon.Dispose();
                }
                _contextMenu?.Dispose();
                Application.ExitThread();
            });
            _isDisposed = true;

            // Give the message loop a moment to exit
            Thread.Sleep(100);
        }
    }

    // ViewModel for MVVM binding
    public class TrayIconViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// Starts as OFFLINE, so the status line reads "Offline" until the first device update.
        /// </summary>
        private DeviceStatus_e _deviceStatus = DeviceStatus_e.OFFLINE;
        private bool _arautoConnected;
        private int _runningAppInstances;
        private string _serviceStatus = "Initializing...";
        private bool _passavanteServerActive;
        private int _pendingMessagesCount;

        /// <summary>
        /// Raises two notifications on a change: one for DeviceStatus and one for the derived
        /// DeviceStatusText. TrayIconManager therefore refreshes the menu twice for one status
        /// change.
        /// </summary>
        public DeviceStatus_e DeviceStatus
        {
            get => _deviceStatus;
            set
            {
                if (_deviceStatus != value)
                {
                    _deviceStatus = value;
                    OnPropertyChanged();
                    OnPropertyChanged(nameof(DeviceStatusText));
                }
            }
        }

        /// <summary>
        /// The four licence-related states all display as "Active"; any enum value not listed
        /// displays as "Unknown".
        /// </summary>
        public string DeviceStatusText => _deviceStatus switch
        {
            DeviceStatus_e.ACTIVE or DeviceStatus_e.NeedLicense or DeviceStatus_e.CustomLicense or DeviceStatus_e.FullLicensed => "Active",
            DeviceStatus_e.GUEST => "Guest",
            DeviceStatus_e.OFFLINE => "Offline",
            DeviceStatus_e.OBSOLETE => "Obsolete",
            _ => "Unknown"
        };

        public bool ArautoConnected
        {
            get => _arautoConnected;
            set
            {
                if (_arautoConnected != value)
                {
                    _arautoConnected = value;
                    OnPropertyChanged();
                }
            }
        }

        public bool PassavanteServerActive
        {
            get => _passavanteServerActive;
            set
            {
                if (_passavanteServerActive != value)
                {
                    _passavanteServerActive = value;
                    OnPropertyChanged();
                }
            }
        }

        public int RunningAppInstances
        {
            get => _runningAppInstances;
            set
            {
                if (_runningAppInstances != value)
                {
                    _runningAppInstances = value;
                    OnPropertyChanged();
                }
            }
        }

        /// <summary>
        /// The != comparison on strings is by value, so assigning equal text raises no event.
        /// </summary>
        public string ServiceStatus
        {
            get => _serviceStatus;
            set
            {
                if (_serviceStatus != value)
                {
                    _serviceStatus = value;
                    OnPropertyChanged();
                }
            }
        }

        public int PendingMessagesCount
        {
            get => _pendingMessagesCount;
            set
            {
                if (_pendingMessagesCount != value)
                {
                    _pendingMessagesCount = value;
                    OnPropertyChanged();
                }
            }
        }

        /// <summary>
        /// A plain auto-property with no notification, unlike the other properties.
        /// </summary>
        public string LogsFolderPath { get; set; } = string.Empty;

        public event PropertyChangedEventHandler? PropertyChanged;

        /// <summary>
        /// CallerMemberName fills in the calling property's name when a setter calls this without
        /// an argument.
        /// </summary>
        protected virtual void OnPropertyChanged([CallerMemberName] string? propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
