/*
 * Runs the background client of a desktop service: it signs the device in to a web API, pulls
 * server data into the shared StorageManager stores, shows Windows toast notifications, keeps a
 * tray icon current, and drives self-update. Work arrives two ways. The mediator's service handler
 * answers local requests, such as tray updates, notifications and window openings, with a reply.
 * Arauto messages are handled without a reply and carry the update check and "update now" flows.
 * All HTTP traffic goes through one HttpClient whose default headers (bearer token, locale) are
 * shared state, so MCSendPostAsync and MCSendGetAsync serialize requests with a lock. Connect
 * stores the service reference, logs in, then loads data; most fetch methods return false without
 * a request until the device status counts as logged in.
 */
using Microsoft.Toolkit.Uwp.Notifications;
using SybeTia.Arauto.Client.SharedLib.Passavante;
using SybeTia.Arauto.Passavante.Client;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CLib.Models.Locales;
using SybeTia.SingletonClient.Controllers;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Net.Http.Json;
using System.Text.Json;
using System.Text.Json.Serialization;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;

namespace SybeTia.SingletonClient;

/// <summary>
/// Implements IMCSingletonClient; the auth and data controllers and the logger built in the
/// constructor are each given this instance.
/// </summary>
public class MCSingletonClient : IMCSingletonClient
{
    private readonly AuthController _authController;
    private readonly DataController _dataController;
    private readonly MCLogger _logger;
    /// <summary>
    /// Used both to register the service request handler and to send messages to Arauto, including
    /// the session-renew notice from AddSessionTokenHeader.
    /// </summary>
    internal readonly IArautoMediator _mediator;
    private readonly TrayIconManager _trayIcon;
    /// <summary>
    /// Pipe client to the updater; created in the constructor, but connected and started only when
    /// an update is requested.
    /// </summary>
    private readonly PassavanteClient _updaterPassavanteClient;

    /// <summary>
    /// Used only on Windows, to check that the updater service is installed and running before a
    /// pipe connection is tried.
    /// </summary>
    private WINServiceManager _updaterServiceManager = new WINServiceManager("SybeTia_BackgroundUpdater");
    /// <summary>
    /// Folder name under the temp path; each follow-up launch gets its own GUID subfolder here, and
    /// construction removes subfolders older than 24 hours.
    /// </summary>
    private const string FollowupTempPrefix = "SybeTia.UpdateFollowUp";
    /// <summary>
    /// Counts startup-triggered checks not yet answered: raised before the startup check, then
    /// swapped back to 0 by the next version response, which is then treated as the startup check.
    /// </summary>
    private int _pendingStartupUpdateChecks;
    /// <summary>
    /// Read by WaitUntilLoaded, which polls it only briefly.
    /// </summary>
    public bool IsLoaded;

    /// <summary>
    /// Null until Connect stores it; the issue, settings and restart handlers read it.
    /// </summary>
    public IMCService SERVICE { get; private set; }
    public IMCClient_AuthController AuthController => _authController;
    public IMCSingletonClient_DataController DataController => _dataController;
    public IMCLogger Logger => _logger;

    public object TrayIcon => _trayIcon;

    /// <summary>
    /// One client for every API call. BaseAddress and the common headers are set in the
    /// constructor; the bearer token and locale header are later changed in place on
    /// DefaultRequestHeaders. A request running past 120 seconds fails with a
    /// TaskCanceledException.
    /// </summary>
    private HttpClient HttpClient { get; set; } = new() { Timeout = TimeSpan.FromSeconds(120) };
    /// <summary>
    /// With a count of one, it lets MCSendPostAsync and MCSendGetAsync have a single request in
    /// flight at a time.
    /// </summary>
    private SemaphoreSlim _requestLock = new(1, 1);
    // The service's sign-in (login, then load) and the hub client's renewal after a refused token can run at
    // once; both set the session header, the device status and the stored lists, so one step runs at a time.
    internal SemaphoreSlim _sessionLock = new(1, 1);
    /// <summary>
    /// Added as default request headers, not query parameters. The locale value is captured when
    /// the instance is built; UpdateHeaderLocale replaces it before every request.
    /// </summary>
    readonly Dictionary<string, string> commonUrlParameters = new()
        {
            { "User-Agent", $"SybeTia_CL/{CGenerals.AppVersion}" },
            { "CurrentLocale", LocalesManager.GetCurrentLocaleCode() }
        };

    /// <summary>
    /// System.Text.Json settings for bodies sent and read here: property names match regardless of
    /// case, and null properties are left out of request bodies. The Newtonsoft calls below do not
    /// use these settings.
    /// </summary>
    private readonly JsonSerializerOptions JsonOptions = new() { PropertyNameCaseInsensitive = true, DefaultIgnoreCondition = JsonIgnoreCondition.WhenWritingNull };

    /// <summary>
    /// Order of steps: the HTTP client is configured before any request can run, and the mediator
    /// is checked and stored before the tray icon, the handlers and the controllers that are given
    /// it or this instance.
    /// </summary>
    public MCSingletonClient(IArautoMediator mediator)
    {

        // Follow-up copies from earlier runs that are older than a day are removed first; failures
        // here are ignored.
        CleanupStaleFollowupArtifacts();
        // Loads the last downloaded support file path, so GetOrGenerateSupportPath can skip the
        // download while that file still exists.
        StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH = RegManager.GetPropValue(MCRegKey_e.SupportFilePath);
        RegManager.SetPropValue(MCRegKey_e.InstallationPath, CGenerals.AppDirLocation);

        // A new HttpClient has no BaseAddress, so this branch runs whenever the configured URI is
        // set, and the common headers are added once, here.
        if (HttpClient.BaseAddress != StorageManager.Instance.CONFIGS.SERVER_ENDPOINT_API_URI)
        {
            HttpClient.BaseAddress = StorageManager.Instance.CONFIGS.SERVER_ENDPOINT_API_URI;
            foreach (var parameter in commonUrlParameters)
                HttpClient.DefaultRequestHeaders.Add(parameter.Key, parameter.Value);
        }

        // Checked only after the HTTP setup, but still before any handler is registered or any
        // object is given the mediator.
        _mediator = mediator ?? throw new ArgumentNullException(nameof(mediator));
        _trayIcon = new TrayIconManager(_mediator);
        _trayIcon.UpdateServiceStatus("Starting...");

        // The handler returns a reply for each request; the event below receives Arauto messages,
        // which get none.
        _mediator.RegisterServiceHandler(HandleMediatorRequestAsync);
        _mediator.OnArautoMessageReceived += OnArautoMessageReceivedAsync;
        // Created but not started; HandleUpdateNowAsync connects it and starts it on demand.
        _updaterPassavanteClient = new PassavanteClient(Consts.Updater_PipeName);
        _updaterPassavanteClient.MessageReceived += OnUpdaterMessageReceivedAsync;

        _authController = new AuthController(this);
        _dataController = new DataController(this);
        // Toast button clicks, including the update Now/Later buttons built in
        // HandleCheckForUpdatesResponseAsync, are delivered through this activation event to the
        // data controller's handler.
        ToastNotificationManagerCompat.OnActivated += _dataController.GetOnActivated();
        _logger = new MCLogger(this);
        // The log file is created before its folder is handed to the tray menu.
        _logger.ContructLoggingFile();

        _trayIcon.SetLogsFolderPath(_logger.LogsFolderPath);

        // Subscribed before the current status is read, so the tray follows later changes; the
        // current value is pushed once by hand.
        StorageManager.Instance.AUTH.CurrentDevice.OnStatusChanged += OnDeviceStatusChanged;
        DeviceStatus_e deviceStatus = StorageManager.Instance.AUTH.CurrentDevice.Status;
        _trayIcon.UpdateDeviceStatus(deviceStatus);
        _trayIcon.UpdateServiceStatus("Running");
    }

    /// <summary>
    /// Waits three minutes, then marks the next version response as a startup check and asks the
    /// data controller for an update check. Cancelling during the wait throws
    /// OperationCanceledException, which ends the method quietly; other errors are logged to the
    /// server.
    /// </summary>
    public async Task StartStartupUpdateWorkflowAsync(CancellationToken stoppingToken)
    {
        try
        {
            await Task.Delay(TimeSpan.FromMinutes(3), stoppingToken).ConfigureAwait(false);
            // Covers a cancellation that lands just as the delay completes.
            if (stoppingToken.IsCancellationRequested)
                return;

            // Raised before the check, so the response handler can tell this check apart from one
            // started another way.
            Interlocked.Increment(ref _pendingStartupUpdateChecks);
            await _dataController.CheckForUpdates().ConfigureAwait(false);
        }
        catch (OperationCanceledException)
        {
        }
        catch (Exception ex)
        {
            await LogErrorAsync($"Error starting startup update workflow: {ex}");
        }
    }

    /// <summary>
    /// Deletes each subfolder of the follow-up temp root whose creation time is at least 24 hours
    /// old. A folder that cannot be deleted, for example because a process still holds its files,
    /// is skipped and tried again at the next construction.
    /// </summary>
    private static void CleanupStaleFollowupArtifacts()
    {
        try
        {
            var root = Path.Combine(Path.GetTempPath(), FollowupTempPrefix);
            if (!Directory.Exists(root))
                return;

            foreach (var folder in Directory.EnumerateDirectories(root))
            {
                try
                {
                    var info = new DirectoryInfo(folder);
                    // Example: a folder created 23 hours ago is kept; one created 25 hours ago is
                    // deleted with all its contents.
                    if (DateTime.UtcNow - info.CreationTimeUtc < TimeSpan.FromHours(24))
                        continue;

                    Directory.Delete(folder, true);
                }
                catch
                {
                    // Best effort cleanup
                }
            }
        }
        catch
        {
            // Best effort cleanup
        }
    }

    /// <summary>
    /// Passes the new device status to the tray icon; subscribed to the device's status event in
    /// the constructor.
    /// </summary>
    private Task OnDeviceStatusChanged(DeviceStatus_e newStatus)
    {
        _trayIcon.UpdateDeviceStatus(newStatus);
        return Task.CompletedTask;
    }

    /// <summary>
    /// Handles mediator requests (async communication between different sections of the application)
    /// </summary>
    private async Task<ArautoMediatorResponse> HandleMediatorRequestAsync(ArautoMessage message, CancellationToken cancellationToken)
    {
        try
        {
            // Each reply carries the request's Id as text, so the sender can match it to its
            // request. The three status events share one handler because each carries a
            // TrayIconUpdatePayload. Unknown names get an error reply, not an exception.
            switch (message.EventName)
            {
                case "notification:new":
                    return await HandleNotificationAsync(message);

                case "device:statusUpdate":
                case "device:sessionRenew":
                case "service:connectionStatusChanged":
                    return HandleTrayIconUpdate(message);

                case "local:service:updateRunningInstances":
                    return HandleUpdateRunningInstances(message);

                case "local:service:openNewIssue":
                    return await HandleNewIssueRequestAsync(message);

                case "local:service:openStandaloneApp":
                    return await HandleOpenAppRequestAsync(message);

                case "local:service:openSettings":
                    return await HandleOpenSettingsRequestAsync(message);

                case "local:service:restartService":
                    return await HandleRestartServiceRequestAsync(message);
                

                default:
                    return ArautoMediatorResponse.Error($"Unknown event name: {message.EventName}", message.Id.ToString());
            }
        }
        catch (Exception ex)
        {
            // Exceptions that the specific handlers do not catch are logged to the server and
            // returned as an error reply with the exception message.
            await LogErrorAsync($"MCService mediator handler error: {ex}");
            return ArautoMediatorResponse.Error(ex.Message, message.Id.ToString());
        }
    }

    /// <summary>
    /// Shows the notification as a toast, then marks it read on the server. The mark-read result is
    /// not checked, so the reply is Ok even when the device is not logged in or that request fails;
    /// only a missing payload or an exception gives an error.
    /// </summary>
    private async Task<ArautoMediatorResponse> HandleNotificationAsync(ArautoMessage message)
    {
        try
        {
            var notification = message.GetContent<Notification>();
            if (notification == null)
                return ArautoMediatorResponse.Error("Invalid Notification", message.Id.ToString());

            // Buttons are passed only when the list has at least one entry; a null or empty list
            // gives a plain toast.
            if (notification.ActionEvents != null && notification.ActionEvents.Count > 0)
                WINNotificationManager.ThrowNotification(notification, actionEvents: notification.ActionEvents);
            else
                WINNotificationManager.ThrowNotification(notification);

            await MarkNotificationAsRead(new MarkNotificationAsReadRequest { Identifier = notification.Id });

            return ArautoMediatorResponse.Ok("Notification processed", message.Id.ToString());
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to process notification: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Applies only the payload fields that are set. For example, a message carrying just
    /// IsConnected changes the Arauto status and leaves the service status, pipe status and pending
    /// count on the tray untouched.
    /// </summary>
    private ArautoMediatorResponse HandleTrayIconUpdate(ArautoMessage message)
    {
        try
        {
            var payload = message.GetContent<TrayIconUpdatePayload>();
            if (payload == null)
                return ArautoMediatorResponse.Error("Invalid payload for tray icon update", message.Id.ToString());

            if (payload.Status != null)
                _trayIcon.UpdateServiceStatus(payload.Status);
            if (payload.IsConnected != null)
                _trayIcon.UpdateArautoStatus(payload.IsConnected.Value);
            if (payload.PassavanteServerActive != null)
                _trayIcon.UpdatePassavanteStatus(payload.PassavanteServerActive.Value);
            if (payload.PendingMessagesCount != null)
                _trayIcon.UpdatePendingMessagesCount(payload.PendingMessagesCount.Value);

            return ArautoMediatorResponse.Ok("Tray icon updated", message.Id.ToString());
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to update tray icon: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Sets the tray's running-instance count from the payload's Count.
    /// </summary>
    private ArautoMediatorResponse HandleUpdateRunningInstances(ArautoMessage message)
    {
        try
        {
            var payload = message.GetContent<RunningInstancesPayload>();
            if (payload == null)
                return ArautoMediatorResponse.Error("Invalid payload for running instances update", message.Id.ToString());

            _trayIcon.UpdateRunningInstances(payload.Count);

            return ArautoMediatorResponse.Ok("Running instances updated", message.Id.ToString());
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to update running instances: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Opens the server's issue-creation page in an inner-view window through SERVICE, which
    /// Connect sets; any exception becomes an error reply.
    /// </summary>
    private async Task<ArautoMediatorResponse> HandleNewIssueRequestAsync(ArautoMessage message)
    {
        try
        {
            // The URL is the API base URI followed by /Issue/Create.
            var url = $"{StorageManager.Instance.CONFIGS.SERVER_ENDPOINT_API_URI}/Issue/Create";
            await SERVICE.APPINNERVIEW.OpenNewIndowWindow(url);

            return ArautoMediatorResponse.Ok("New issue window opened", message.Id.ToString());
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to open new issue: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Task.Run moves the launch to a thread-pool thread; the Ok reply is sent after the launch
    /// call returns.
    /// </summary>
    private async Task<ArautoMediatorResponse> HandleOpenAppRequestAsync(ArautoMessage message)
    {
        try
        {
            await Task.Run(() => ExeManager.ExecuteAppByName("App", Array.Empty<string>()));

            return ArautoMediatorResponse.Ok("Standalone app launched", message.Id.ToString());
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to open app: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Same flow as the issue handler, opening the /Settings page instead.
    /// </summary>
    private async Task<ArautoMediatorResponse> HandleOpenSettingsRequestAsync(ArautoMessage message)
    {
        try
        {
            var url = $"{StorageManager.Instance.CONFIGS.SERVER_ENDPOINT_API_URI}/Settings";
            await SERVICE.APPINNERVIEW.OpenNewIndowWindow(url);

            return ArautoMediatorResponse.Ok("Settings window opened", message.Id.ToString());
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to open settings: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Logs the request through the server error log, then, if SERVICE is set, schedules the
    /// restart on a background task and replies at once. Without SERVICE no restart happens and an
    /// error reply is returned.
    /// </summary>
    private async Task<ArautoMediatorResponse> HandleRestartServiceRequestAsync(ArautoMessage message)
    {
        try
        {
            await LogErrorAsync("Restart service requested from tray icon");

            if (SERVICE != null)
            {
                // The task is not awaited, and its 500 ms delay gives time for this Ok reply to be
                // returned before the process exits.
                _ = Task.Run(async () =>
                {
                    await Task.Delay(500);
                    RestartApplication();
                });

                return ArautoMediatorResponse.Ok("Service restart initiated", message.Id.ToString());
            }
            else
            {
                return ArautoMediatorResponse.Error("Service reference not available", message.Id.ToString());
            }
        }
        catch (Exception ex)
        {
            return ArautoMediatorResponse.Error($"Failed to restart service: {ex.Message}", message.Id.ToString());
        }
    }

    /// <summary>
    /// Starts a new instance of the current executable and exits this one with code 0. The instance
    /// mutex is released, disposed and cleared before the new process starts, so this process no
    /// longer holds it when the new one runs.
    /// </summary>
    private static void RestartApplication()
    {
        var currentExe = Process.GetCurrentProcess().MainModule.FileName;
        var psi = new ProcessStartInfo
        {
            FileName = currentExe,
            UseShellExecute = true
        };
        if (MCContext.InstanceMutex != null)
        {
            MCContext.InstanceMutex.ReleaseMutex();
            MCContext.InstanceMutex.Dispose();
            MCContext.InstanceMutex = null;
        }
        // With UseShellExecute set, the executable is started through the shell.
        Process.Start(psi);
        Environment.Exit(0);
    }


    /// <summary>
    /// Receives Arauto messages. Four event names are handled and any other is ignored; handler
    /// results are discarded and exceptions are logged to the server.
    /// </summary>
    internal async Task OnArautoMessageReceivedAsync(ArautoMessage message)
    {
        try
        {
            Console.WriteLine("MCService received Arauto message: " + message.EventName + " from " + message.SenderName);

            switch (message.EventName)
            {
                case "notification:new":
                    await HandleNotificationAsync(message);
                    break;
                case "version:checkForUpdates":
                    await HandleCheckForUpdatesAsync(message);
                    break;
                case "version:checkForUpdates:response":
                    await HandleCheckForUpdatesResponseAsync(message);
                    break;
                case "version:updatenow":
                    await HandleUpdateNowAsync(message);
                    break;
            }
        }
        catch (Exception ex)
        {
            await LogErrorAsync($"Error processing Arauto message: {ex}");
        }
    }

    /// <summary>
    /// Handles check for updates request
    /// </summary>
    private async Task HandleCheckForUpdatesAsync(ArautoMessage message)
    {
        try
        {
            // When the message has no filter content, a filter holding only the update type stored
            // in the registry is used. GetAllVersions stores the versions, and no reply is sent
            // from here.
            var requestFilter = message.GetContent<GetVersionRequestFilter>();

            if (requestFilter == null)
            {
                requestFilter = new GetVersionRequestFilter
                {
                    FilterTypes = [RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType)]
                };
            }

            await GetAllVersions(requestFilter);
        }
        catch (Exception ex)
        {
            await LogErrorAsync($"Error handling CheckForUpdates: {ex}");
        }
    }

    /// <summary>
    /// Decides whether to show an "update available" toast for the version in the message. The
    /// decision, including the automatic-updates setting, is left to
    /// SettingsManager.CanNotifyVersion. When it allows the toast, the toast is shown with Now and
    /// Later buttons, and the time it was shown is recorded.
    /// </summary>
    internal async Task HandleCheckForUpdatesResponseAsync(ArautoMessage message)
    {
        try
        {
            var latestVersion = message.GetContent<MCVersion>();
            if (latestVersion != null)
            {
                var now = DateTime.Now;
                // Example: the startup workflow raised the count to 1, so this response swaps it
                // to 0, gets true and records the startup check time. A second response right
                // after swaps 0, gets false and counts as a check not started at startup.
                var wasStartupCheck = Interlocked.Exchange(ref _pendingStartupUpdateChecks, 0) > 0;
                if (wasStartupCheck)
                    SettingsManager.RecordStartupCheck(now);

                var automaticUpdatesEnabled = RegManager.GetPropValue<bool>(MCRegKey_e.AutomaticUpdatesVerification);
                var decisionReason = string.Empty;
                if (SettingsManager.CanNotifyVersion(
                    latestVersion,
                    automaticUpdatesEnabled,
                    now,
                    wasStartupCheck,
                    out decisionReason))
                {
                    // Security patches get the security title and message and High importance; the
                    // category is SYSTEM either way.
                    var notification = new Notification
                    {
                        Title = latestVersion.IsSecurityPatch ? LocalesManager.CurrentLocale.GENERAL.ON_SECURITY_UPDATE_AVAILABLE_TITLE
                                                               : LocalesManager.CurrentLocale.GENERAL.ON_UPDATE_AVAILABLE_TITLE,
                        Description = latestVersion.IsSecurityPatch ? LocalesManager.CurrentLocale.GENERAL.ON_SECURITY_UPDATE_AVAILABLE_MESSAGE
                                                                    : LocalesManager.CurrentLocale.GENERAL.ON_UPDATE_AVAILABLE_MESSAGE,
                        Category = latestVersion.IsSecurityPatch ? NotificationCategories_e.SYSTEM
                                                                  : NotificationCategories_e.SYSTEM,
                        Importance = latestVersion.IsSecurityPatch ? NotificationImportance_e.High : NotificationImportance_e.Normal
                    };

                    // The version type is sent as its integer value in text, e.g. an enum value of
                    // 2 becomes "2"; both buttons carry it along with their UpdateAction.
                    var versionType = ((int)latestVersion.Type).ToString();
                    // The Later button also carries a 60-minute snooze argument. Clicks reach the
                    // toast activation handler that is wired up in the constructor.
                    var actionEvents = new List<ToastButton>
                    {
                        new ToastButton().SetContent(LocalesManager.CurrentLocale.GENERAL.UPDATE_NOW_TITLE)
                            .AddArgument("UpdateAction", "Now")
                            .AddArgument("VersionType", versionType),
                        new ToastButton().SetContent(LocalesManager.CurrentLocale.GENERAL.REMIND_LATER_TITLE)
                            .AddArgument("UpdateAction", "Later")
                            .AddArgument("VersionType", versionType)
                            .AddArgument("SnoozeMinutes", "60")
                    };

                    WINNotificationManager.ThrowNotification(notification, actionEvents);
                    SettingsManager.RecordNotificationShown(now);
                }
            }
        }
        catch (Exception ex)
        {
            await LogErrorAsync($"Error handling CheckForUpdatesResponse: {ex}");
        }
    }

    /// <summary>
    /// Handles update now request
    /// </summary>
    internal async Task HandleUpdateNowAsync(ArautoMessage message)
    {
        // The reply starts as a failure and is sent only on the paths that stop here. On the
        // success path the updater answers itself, and OnUpdaterMessageReceivedAsync forwards its
        // "version:updatenow:response" to Arauto.
        var response = new UpdateNowResponse
        {
            Success = false,
            RequestId = message.Id
        };

        try
        {
            // The raw content is read again as dynamic, so its versionType field can be used when
            // no installer path was given.
            dynamic payload = message.GetContent<object>();

            var requestPayload = message.GetContent<UpdateNowRequestPayload>();
            // Without an installer path, an installer is downloaded first and scheduled for now.
            if (requestPayload == null || string.IsNullOrWhiteSpace(requestPayload.InstallerFilePath))
            {
                MCVersionType_e versionType = payload?.versionType ?? RegManager.GetPropValue<MCVersionType_e>(MCRegKey_e.UpdateType);
                // GenerateNewInstallation's result is not read; the registry check below stops the
                // flow when no file exists at the stored path.
                await GenerateNewInstallation(versionType);

                var installerPath = RegManager.GetPropValue(MCRegKey_e.PendingInstallationPath);
                if (string.IsNullOrWhiteSpace(installerPath) || !File.Exists(installerPath))
                    throw new Exception("Downloaded file was not found. It may have been removed by antivirus.");

                requestPayload = new UpdateNowRequestPayload
                {
                    InstallerFilePath = installerPath,
                    ScheduleTime = DateTime.Now
                };
            }

            // Off Windows there is no service manager: the updater runs as a console host and
            // is reached through its pipe alone.
            if (OperatingSystem.IsWindows() && !_updaterServiceManager.IsServiceInstalled())
            {
                response.Message = "Updater service isn't intalled";
                response.ErrorDetails = "Updater service not installed";
                response.FilePath = requestPayload.InstallerFilePath;
                response.ScheduledTime = requestPayload.ScheduleTime;
                await SendUpdateNowResponseToArautoAsync(message, response);
                return;
            }

            // An installed but stopped updater service is started and given 500 ms before the pipe
            // connection is tried.
            if (OperatingSystem.IsWindows() && !_updaterServiceManager.IsServiceRunning())
            {
                _updaterServiceManager.StartService();
                await Task.Delay(500);
            }

            // Reached on every platform; a failed connection ends the flow with a failure reply.
            var updaterConnected = await _updaterPassavanteClient.TryConnectToNamedPipeAsync();
            if (!updaterConnected)
            {
                response.Message = "Updater service is unavailable.";
                response.ErrorDetails = "Could not connect to updater IPC endpoint.";
                response.FilePath = requestPayload.InstallerFilePath;
                response.ScheduledTime = requestPayload.ScheduleTime;
                await SendUpdateNowResponseToArautoAsync(message, response);
                return;
            }

            #region Close pending opened processes
            // A false result, meaning the user cancelled, declined the forced close, or an error
            // occurred, ends the flow.
            var canContinueWithUpdateAndClosedProccesses = await PreparePendingOpenedProcessesForUpdateAsync();
            if (!canContinueWithUpdateAndClosedProccesses)
            {
                response.Message = "Update canceled due to open processes.";
                response.ErrorDetails = "User canceled the update due to open SybeTia processes.";
                response.FilePath = requestPayload.InstallerFilePath;
                response.ScheduledTime = requestPayload.ScheduleTime;
                await SendUpdateNowResponseToArautoAsync(message, response);
                return;
            }
            #endregion

            // A failed follow-up launch is only logged. The update request is still sent, just
            // without the follow-up's path and process id.
            var followupLaunch = TryPrepareAndLaunchUpdateFollowup(requestPayload);
            if (followupLaunch.Success)
            {
                requestPayload.FollowupExecutablePath = followupLaunch.ExecutablePath;
                // The follow-up process's id is what goes into ParentProcessId.
                requestPayload.ParentProcessId = followupLaunch.FollowupPid;
                // Kept if the sender set it; otherwise the current app domain's friendly name is
                // used.
                requestPayload.MainAppExecutablePath ??= AppDomain.CurrentDomain.FriendlyName;
            }
            else
            {
                await LogErrorAsync("UpdateFollowup launch failed: " + followupLaunch.Error);
            }

            // Started only once per instance; the 250 ms pause follows that first start, before
            // the send.
            if (!_updaterPassavanteClient.IsStarted)
            {
                _updaterPassavanteClient.Start();
                await Task.Delay(250);
            }

            // The request is rebuilt from the incoming message with this service as sender and the
            // payload, which may have been filled in above.
            var requestMessage = message.CreateVariation(
                "MCService",
                "version:updatenow",
                requestPayload);

            await _updaterPassavanteClient.SendMessageAsync(requestMessage);
        }
        catch (Exception ex)
        {
            // Any exception, including the missing-installer one, leads to a failure reply, a
            // server log entry and a warning toast carrying the exception message.
            response.Success = false;
            response.Message = "Failed to request updater execution";
            response.ErrorDetails = ex.Message;

            await LogErrorAsync($"Error handling UpdateNow: {ex}");

            WINNotificationManager.ThrowNotification(new Notification
            {
                Title = "Update Failed",
                Description = "Failed to download or execute installer: " + ex.Message,
                Category = NotificationCategories_e.WARNING
            });

            await SendUpdateNowResponseToArautoAsync(message, response);
        }
    }

    /// <summary>
    /// Shows a modal message box in front of the user. Without a WPF main window, the box is shown
    /// with DefaultDesktopOnly. Otherwise the main window is restored, activated and set topmost
    /// then back, which raises it without leaving it pinned, and the box is owned by it.
    /// </summary>
    private MessageBoxResult ShowFocusedMessageBox(string message, string title, MessageBoxButton buttons, MessageBoxImage image = MessageBoxImage.Warning)
    {
        var mainWindow = System.Windows.Application.Current?.MainWindow;
        if (mainWindow == null)
            return MessageBox.Show(message, title, buttons, image, MessageBoxResult.None, MessageBoxOptions.DefaultDesktopOnly);

        if (mainWindow.WindowState == WindowState.Minimized)
            mainWindow.WindowState = WindowState.Normal;

        mainWindow.Activate();
        mainWindow.Topmost = true;
        mainWindow.Topmost = false;
        mainWindow.Focus();

        return MessageBox.Show(mainWindow, message, title, buttons, image);
    }

    /// <summary>
    /// Returns whether the update may go on with respect to the processes looked up by name here.
    /// With no match running, it returns true without a prompt. Up to three OK/Cancel prompts each
    /// re-check after OK, and Cancel at any prompt returns false. Any exception returns false.
    /// </summary>
    private async Task<bool> PreparePendingOpenedProcessesForUpdateAsync()
    {
        try
        {
            int attempt = 0;
            var processes = System.Diagnostics.Process.GetProcessesByName("SLDWORKS");

            while (processes.Length > 0 && attempt < 3)
            {
                if (ShowFocusedMessageBox(
                        LocalesManager.CurrentLocale.SECTIONS.SETTINGS.PENDING_OPENED_PROCESS_MESSAGE,
                        LocalesManager.CurrentLocale.SECTIONS.SETTINGS.PENDING_OPENED_PROCESS_TITLE,
                        // .NET Framework's WPF has no RetryCancel: OK tries again.
                        MessageBoxButton.OKCancel,
                        MessageBoxImage.Warning) == MessageBoxResult.Cancel)
                {
                    return false;
                }

                await LogErrorAsync($"Waiting for SybeTia processes to close before update...");
                attempt++;

                processes = System.Diagnostics.Process.GetProcessesByName("SLDWORKS");
            }

            // Example: two matches run and the user presses OK twice, and both have closed by the
            // second re-check; the loop ends with attempt 2 and no match, so true is returned. If
            // they still run after the third OK, attempt is 3 and the force-close prompt appears.
            if (attempt == 3 && processes.Length > 0)
            {
                if (ShowFocusedMessageBox(
                        LocalesManager.CurrentLocale.SECTIONS.SETTINGS.PENDING_OPENED_PROCESS_FORCE_CLOSESURE_CONFIRMATION_MESSAGE,
                        LocalesManager.CurrentLocale.SECTIONS.SETTINGS.PENDING_OPENED_PROCESS_FORCE_CLOSESURE_CONFIRMATION_TITLE,
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Warning) == MessageBoxResult.Yes)
                {
                    // The list is fetched again, so a process that closed since the last check is
                    // not targeted. Yes returns true even if a kill fails; No returns false.
                    foreach (var process in System.Diagnostics.Process.GetProcessesByName("SLDWORKS"))
                    {
                        try
                        {
                            process.Kill();
                            await LogErrorAsync($"Forcefully terminated process: {process.ProcessName} (PID: {process.Id})");
                        }
                        catch (Exception ex)
                        {
                            await LogErrorAsync($"Failed to terminate process: {process.ProcessName} (PID: {process.Id}). Error: {ex.Message}");
                        }
                    }

                    return true;
                }
                else
                    return false;
            }

            return true;
        }
        catch (Exception ex)
        {
            await LogErrorAsync($"Error preparing processes for update: {ex}");
            return false;
        }
    }

    /// <summary>
    /// Copies the follow-up executable, every DLL in its folder and its .config file when present
    /// into a new temp subfolder. It then starts the copy with the payload's pipe name and that
    /// folder. It returns the copy's path, process id and folder, or a failure message for a
    /// missing source, a process that did not start, or any exception.
    /// </summary>
    private FollowupLaunchResult TryPrepareAndLaunchUpdateFollowup(UpdateNowRequestPayload requestPayload)
    {
        try
        {
            var sourceFolder = ExeManager.GetUpdateFollowUpPath();
            var sourceExe = Path.Combine(sourceFolder, "SybeTia.UpdateFollowUp.exe");
            if (string.IsNullOrWhiteSpace(sourceExe) || !File.Exists(sourceExe))
                return FollowupLaunchResult.Fail("UpdateFollowup executable was not found.");

            // "N" formats the GUID as 32 hex digits without hyphens. Each launch gets its own
            // folder, so an earlier copy that is still in use is not overwritten.
            var runId = Guid.NewGuid().ToString("N");
            var tempRoot = Path.Combine(Path.GetTempPath(), FollowupTempPrefix, runId);
            Directory.CreateDirectory(tempRoot);

            var followupExePath = Path.Combine(tempRoot, Path.GetFileName(sourceExe));
            File.Copy(sourceExe, followupExePath, true);
            // The window needs its configuration and the libraries it loads beside it.
            foreach (var dependency in Directory.GetFiles(sourceFolder, "*.dll").Append(sourceExe + ".config").Where(File.Exists))
                File.Copy(dependency, Path.Combine(tempRoot, Path.GetFileName(dependency)), true);

            // The only argument is a single pipename=value pair taken from the request payload.
            var arguments = $"pipename={requestPayload.PipeName}";
            var followupProcess = ExeManager.ExecuteAppByPathAndGetProcess(
                followupExePath,
                arguments,
                Array.Empty<string>(),
                tempRoot);

            if (followupProcess == null)
                return FollowupLaunchResult.Fail("UpdateFollowUp process did not start.");

            return FollowupLaunchResult.Ok(followupExePath, followupProcess.Id, tempRoot);
        }
        catch (Exception ex)
        {
            return FollowupLaunchResult.Fail(ex.Message);
        }
    }


    /// <summary>
    /// Wraps the reply in a variation of the source message, with this service as sender and event
    /// "version:updatenow:response", and sends it to Arauto.
    /// </summary>
    private async Task SendUpdateNowResponseToArautoAsync(ArautoMessage sourceMessage, UpdateNowResponse response)
    {
        var messageToArauto = sourceMessage.CreateVariation(
            "MCService",
            "version:updatenow:response",
            response);

        await _mediator.SendToArautoAsync(messageToArauto);
    }

    /// <summary>
    /// Passes only update-progress messages and update replies from the updater pipe on to Arauto,
    /// unchanged; other updater events are dropped.
    /// </summary>
    private async Task OnUpdaterMessageReceivedAsync(ArautoMessage message)
    {
        if (message.EventName != "version:updateInProgress" &&
            message.EventName != "version:updatenow:response")
        {
            return;
        }

        await _mediator.SendToArautoAsync(message);
    }

    /// <summary>
    /// Builds a "version:updateInProgress" message whose content holds the flag and text, and sends
    /// it to Arauto.
    /// </summary>
    private async Task BroadcastUpdateInProgress(bool inProgress, string message)
    {
        var progressMessage = new ArautoMessage
        {
            EventName = "version:updateInProgress",
            SenderName = "MCService"
        };

        progressMessage.SetContent(new UpdateInProgressInfo
        {
            InProgress = inProgress,
            Message = message
        });

        await _mediator.SendToArautoAsync(progressMessage);
    }

    /// <summary>
    /// Logs error messages to the server
    /// </summary>
    private async Task LogErrorAsync(string message)
    {
        try
        {
            // Sent as an MCS-ERROR entry in the Error category. SendLog returns false instead of
            // throwing when the device is not logged in or the request fails, so such messages are
            // dropped without reaching the console line.
            await SendLog(new Log
            {
                Name = "MCS-ERROR",
                Category = LogCategory_e.Error,
                Value = message
            });
        }
        catch
        {
            // Fallback to console if logging fails
            Console.WriteLine($"LOG ERROR: {message}");
        }
    }

    /// <summary>
    /// Stores the service, then logs in and, only if that succeeds, loads data through the data
    /// controller. Returns false if either step fails.
    /// </summary>
    public async Task<bool> Connect(IMCService mCService)
    {
        SERVICE = mCService;

        var loginResult = await _authController.LogIn().ConfigureAwait(false);
        if (loginResult)
            loginResult = await _dataController.Load();

        return loginResult;
    }
    /// <summary>
    /// Ends the session through the auth controller's LogOut.
    /// </summary>
    public async Task<bool> Disconnect() => await _authController.LogOut().ConfigureAwait(false);
    /// <summary>
    /// Posts the answer and returns whether the server accepted it. The body is read and discarded,
    /// and any exception gives false.
    /// </summary>
    public async Task<bool> SendNotificationAnswer(NotificationAnswerRequest request)
    {
        try
        {
            HttpResponseMessage postResponse = await MCSendPostAsync(request, "Notification/Answer");
            await postResponse.Content.ReadAsStringAsync();
            return postResponse.IsSuccessStatusCode;
        }
        catch (Exception ex)
        {
            return false;
        }
    }

    /// <summary>
    /// A loaded device carries its licence status (set by SetValidSections) and stays logged in.
    /// </summary>
    public bool IsLoggedIn { get => StorageManager.Instance.AUTH.CurrentDevice.Status is DeviceStatus_e.ACTIVE or DeviceStatus_e.OFFLINE
                            or DeviceStatus_e.NeedLicense or DeviceStatus_e.CustomLicense or DeviceStatus_e.FullLicensed; }
    /// <summary>
    /// Registers the device first when no UID is stored, without checking Signup's result. With no
    /// stored session token it does a full login. Otherwise it puts the stored token on the client
    /// and keeps it only if Auth/Status confirms it. Exceptions give false.
    /// </summary>
    public async Task<bool> LogIn()
    {
        try
        {
            if (string.IsNullOrEmpty(RegManager.GetPropValue(MCRegKey_e.UID)))
                await Signup().ConfigureAwait(false);

            var SessionToken = RegManager.GetPropValue(MCRegKey_e.Session);
            if (string.IsNullOrEmpty(SessionToken))
                return await NewLogIn().ConfigureAwait(false);

            AddSessionTokenHeader(SessionToken);
            // Short-circuits: NewLogIn runs only when the stored session is not valid.
            return await IsCurrentSessionValid().ConfigureAwait(false) || await NewLogIn().ConfigureAwait(false);
        }
        catch
        {

        }
        return false;
    }
    /// <summary>
    /// Posts the device id and Windows id as a two-element GUID array to Auth/LogInWindows. A
    /// successful reply with a session installs its JWT as the bearer token and returns the
    /// Auth/Status check. Any other reply, a missing session or an exception gives false.
    /// </summary>
    public async Task<bool> NewLogIn()
    {
        try
        {
            Guid[] data = [StorageManager.Instance.AUTH.CurrentDevice.Id, StorageManager.Instance.AUTH.CurrentDevice.Windows];

            HttpResponseMessage response = await MCSendPostAsync(data, "Auth/LogInWindows")
                .ConfigureAwait(false);

            if (response.IsSuccessStatusCode)
            {
                LogInResponse? logInResponse = await response.Content.ReadFromJsonAsync<LogInResponse>(JsonOptions)
                    .ConfigureAwait(false);
                if (logInResponse?.Session != null)
                {
                    AddSessionTokenHeader(logInResponse.Session.JwtToken);
                    return await IsCurrentSessionValid().ConfigureAwait(false);
                }
            }
        }
        catch (Exception ex)
        {
            return false;
        }
        return false;
    }
    /// <summary>
    /// Puts the token on every later request and keeps one copy in the device's session context,
    /// removing any existing "Bearer" entry first so Add never meets the key. It then tells Arauto
    /// the session was renewed, without waiting for the send. Last, it saves the token in the
    /// registry so LogIn can reuse it on the next start.
    /// </summary>
    private void AddSessionTokenHeader(string token)
    {
        HttpClient.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", token);
        if (StorageManager.Instance.AUTH.CurrentDevice.SessionContext.TryGetValue("Bearer", out var _)) StorageManager.Instance.AUTH.CurrentDevice.SessionContext.Remove("Bearer");
        StorageManager.Instance.AUTH.CurrentDevice.SessionContext.Add("Bearer", token);
        ArautoMessage message = new ArautoMessage
        {
            EventName = "device:sessionRenew",
            ContextReference = StorageManager.Instance.AUTH.CurrentDevice.Id.ToString()
        };

        _ = _mediator.SendToArautoAsync(message);

        RegManager.SetPropValue(MCRegKey_e.Session, token);
    }
    /// <summary>
    /// Posts an empty object to Auth/LogOut. On success the device becomes INACTIVE, which makes
    /// IsLoggedIn false and stops the gated fetches. The registry token is left as is. A failed
    /// status or an exception returns false.
    /// </summary>
    public async Task<bool> LogOut()
    {
        try
        {
            HttpResponseMessage response = await MCSendPostAsync(new { }, "Auth/LogOut")
                .ConfigureAwait(false);

            if (response.IsSuccessStatusCode)
            {
                StorageManager.Instance.AUTH.CurrentDevice.Status = DeviceStatus_e.INACTIVE;
                return true;
            }
        }
        catch
        {
            // Ignore errors during logout, as we just want to end the session
        }
        return false;
    }
    /// <summary>
    /// Queries Auth/Status and lets UpdateUserOnlineStatus set the device status from the reply
    /// code. Returns true only when that left the status ACTIVE and the code is not 401.
    /// </summary>
    public async Task<bool> IsCurrentSessionValid()
    {
        try
        {
            HttpResponseMessage response = await MCSendGetAsync("Auth/Status")
                .ConfigureAwait(false);
            UpdateUserOnlineStatus(response.StatusCode);

            // Example: a 401 maps to ACTIVE but still returns false, which sends LogIn to a full
            // login. A 404 maps to INACTIVE and a 409 to BLOCKED, both false. A timeout or network
            // error returns false and leaves the status unchanged.
            if (StorageManager.Instance.AUTH.CurrentDevice.Status == DeviceStatus_e.ACTIVE && response.StatusCode != HttpStatusCode.Unauthorized)
            {
                return true;
            }
        }
        catch (TaskCanceledException ex)
        {
        }
        catch (Exception ex)
        {
        }
        return false;
    }
    /// <summary>
    /// Fetches locale content only when logged in. If the device is not logged in, or the fetch
    /// fails, an empty dictionary is handed to LocalesManager.LoadLocales, so that call happens
    /// every time. Returns whether server content was loaded.
    /// </summary>
    public async Task<bool> LoadLocales()
    {
        var LocalesContent = new Dictionary<string, MCLocale>();
        var res = false;
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage response = await MCSendGetAsync("Information/GetLocales")
                    .ConfigureAwait(false);

                if (response.IsSuccessStatusCode)
                {
                    // Read with the library's default web options, not JsonOptions.
                    LocalesContent = await response.Content.ReadFromJsonAsync<Dictionary<string, MCLocale>>()
                    .ConfigureAwait(false);
                    res = true;
                }
            }
            catch (Exception ex)
            {
            }
        }
        LocalesManager.LoadLocales(LocalesContent);

        return res;
    }

    /// <summary>
    /// Polls IsLoaded at most 10 times with 10 ms delays, about 100 ms before timer rounding, and
    /// returns whether or not it became true.
    /// </summary>
    public async Task WaitUntilLoaded()
    {
        int attempts = (int)10;
        while (!IsLoaded && attempts > 0)
        {
            attempts--;
            await Task.Delay(10).ConfigureAwait(false);
        }
    }
    /// <summary>
    /// Sends hardware details, licences, locale and app version to Information/LoadClient. The
    /// reply sets the device status and the sections it may use; returns true only when a reply
    /// body was read. Because the status now comes from the server, the device can stop counting as
    /// logged in after this call.
    /// </summary>
    public async Task<bool> LoadClient()
    {
        if (IsLoggedIn)
        {
            try
            {
                LoadClientRequest data = new()
                {
                    HardwareData = new Dictionary<string, string>
                    {
                    { "COMPUTER_NAME", StorageManager.Instance.AUTH.CurrentDevice.ComputerName },
                    { "WINDOWS_ID", StorageManager.Instance.AUTH.CurrentDevice.Windows.ToString() },
                    { "DISK", StorageManager.Instance.AUTH.CurrentDevice.Disk },
                    { "MAC_ADDRESS", StorageManager.Instance.AUTH.CurrentDevice.MacAddress },
                    { "PROCESSOR", StorageManager.Instance.AUTH.CurrentDevice.Processor },
                    { "COMPUTER_MODEL", StorageManager.Instance.AUTH.CurrentDevice.Model },
                    { "USERDOMAIN_NAME", StorageManager.Instance.AUTH.CurrentDevice.UserDomainName }
                    }.ToArray(),
                    LicenseData = [.. StorageManager.Instance.AUTH.CurrentDevice.Licenses],
                    Locale = LocalesManager.GetCurrentLocaleCode(),
                    CurrentVersion = CGenerals.AppVersion
                };

                HttpResponseMessage postResponse = await MCSendPostAsync(data, "Information/LoadClient")
                    .ConfigureAwait(false);

                // Reads back the request body that was sent; the text is not used.
                await postResponse.RequestMessage.Content.ReadAsStringAsync();

                if (postResponse.IsSuccessStatusCode)
                {

                    var result = await postResponse.Content.ReadFromJsonAsync<LoadResponse>(JsonOptions)
                        .ConfigureAwait(false);

                    if (result != null)
                    {
                        StorageManager.Instance.AUTH.CurrentDevice.Status = result.DeviceStatus;
                        // SetValidSections receives a copy of the currently stored section list,
                        // so GetSections must have run before this for the server's sections to be
                        // considered.
                        StorageManager.Instance.AUTH.CurrentDevice.SetValidSections(result.Loaded, [.. StorageManager.Instance.SECTIONS.Content]);

                        return true;
                    }
                }
            }
            catch
            {

            }
        }
        return false;
    }

    async private Task<HttpResponseMessage> MCSendPostAsync(object Content, string endpointLocation)
    {
        // The headers are changed under the lock, so no request of another caller is being sent.
        await _requestLock.WaitAsync().ConfigureAwait(false);
        try
        {
            UpdateHeaderLocale();
            // By default PostAsJsonAsync buffers the whole reply before it returns, so callers can
            // read the body after the lock is released. The relative endpoint resolves against
            // BaseAddress.
            return await HttpClient.PostAsJsonAsync(endpointLocation, Content, JsonOptions)
                .ConfigureAwait(false);
        }
        finally
        {
            _requestLock.Release();
        }
    }

    async private Task<HttpResponseMessage> MCSendGetAsync(string endpointLocation)
    {
        // The headers are changed under the lock, so no request of another caller is being sent.
        await _requestLock.WaitAsync().ConfigureAwait(false);
        try
        {
            UpdateHeaderLocale();
            // GetAsync likewise buffers the whole reply body before the lock is released.
            return await HttpClient.GetAsync(endpointLocation)
            .ConfigureAwait(false);
        }
        finally
        {
            _requestLock.Release();
        }
    }

    /// <summary>
    /// Maps an Auth/Status code to the device status: 404 gives INACTIVE, 409 gives BLOCKED, and
    /// every other code, including server errors such as 500, gives ACTIVE.
    /// </summary>
    void UpdateUserOnlineStatus(HttpStatusCode HttpStatusCode)
    {
        if (HttpStatusCode == HttpStatusCode.NotFound)
        {
            StorageManager.Instance.AUTH.CurrentDevice.Status = DeviceStatus_e.INACTIVE;
            return;
        }
        else if (HttpStatusCode == HttpStatusCode.Conflict)
        {
            StorageManager.Instance.AUTH.CurrentDevice.Status = DeviceStatus_e.BLOCKED;
            return;
        }

        StorageManager.Instance.AUTH.CurrentDevice.Status = DeviceStatus_e.ACTIVE;
    }

    void UpdateHeaderLocale()
    {
        // Remove then Add keeps a single CurrentLocale header; Add alone would append a second
        // value.
        HttpClient.DefaultRequestHeaders.Remove("CurrentLocale");
        HttpClient.DefaultRequestHeaders.Add("CurrentLocale", LocalesManager.GetCurrentLocaleCode());
    }

    /// <summary>
    /// Downloads the support executable to a new temp file. If the stored file still exists, it
    /// returns false without a request. A successful reply returns true even when its body is
    /// empty. Only a non-empty body is written and its path saved in the registry, while the
    /// in-memory path takes the new name either way.
    /// </summary>
    public async Task<bool> GetOrGenerateSupportPath()
    {
        if (IsLoggedIn)
        {
            try
            {
                if (File.Exists(StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH))
                    return false;

                HttpResponseMessage postResponse = await MCSendGetAsync("Information/GetSupport");

                if (postResponse.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");

                    var contentResult = await postResponse.Content.ReadAsByteArrayAsync();
                    // GetTempPath ends with a directory separator, so the GUID file name is
                    // appended directly: the temp folder path, then a 36-character GUID, then
                    // .exe.
                    StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH = $"{Path.GetTempPath()}{Guid.NewGuid()}.exe";

                    if (contentResult.Length > 0)
                    {
                        File.WriteAllBytes(StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH, contentResult);
                        RegManager.SetPropValue(MCRegKey_e.SupportFilePath, StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH);
                    }
                    else
                        await SendLog(new Log
                        {
                            Name = "MCC-EMPTY-SUPPORTPATH",
                            Category = LogCategory_e.Error,
                            Value = postResponse.ToString()
                        });
                    return true;
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Posts a log entry when logged in. It returns false instead of throwing when the device is
    /// not logged in, on a failed status, or on an exception.
    /// </summary>
    public async Task<bool> SendLog(Log data)
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendPostAsync(data, "Log/Submit");

                if (postResponse.IsSuccessStatusCode)
                {
                    return true;
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Registers the device's hardware details and licences at Auth/Signup. On success the reply
    /// body, a JSON string, is stored in the registry as the UID and parsed into the device's Id. A
    /// body that is not a GUID makes Guid.Parse throw after the registry write, and the exception
    /// is caught here.
    /// </summary>
    public async Task<bool> Signup()
    {
        try
        {
            SignupRequest data = new()
            {
                HardwareData = new Dictionary<string, string>
                {
                    { "COMPUTER_NAME", StorageManager.Instance.AUTH.CurrentDevice.ComputerName },
                    { "WINDOWS_ID", StorageManager.Instance.AUTH.CurrentDevice.Windows.ToString() },
                    { "DISK", StorageManager.Instance.AUTH.CurrentDevice.Disk },
                    { "MAC_ADDRESS", StorageManager.Instance.AUTH.CurrentDevice.MacAddress },
                    { "PROCESSOR", StorageManager.Instance.AUTH.CurrentDevice.Processor },
                    { "USERDOMAIN_NAME", StorageManager.Instance.AUTH.CurrentDevice.UserDomainName },
                    { "COMPUTER_MODEL", StorageManager.Instance.AUTH.CurrentDevice.Model }
                }.ToArray(),
                LicenseData = [.. StorageManager.Instance.AUTH.CurrentDevice.Licenses]
            };

            HttpResponseMessage response = await MCSendPostAsync(data, "Auth/Signup");

            if (response.IsSuccessStatusCode)
            {
                var content = await response.Content.ReadFromJsonAsync<string>(JsonOptions)
                    .ConfigureAwait(false)
                    ?? string.Empty;
                RegManager.SetPropValue(MCRegKey_e.UID, content);
                StorageManager.Instance.AUTH.CurrentDevice.Id = Guid.Parse(content);
            }
        }
        catch (Exception ex)
        {
            return false;
        }
        return false;
    }

    /// <summary>
    /// Replaces the stored notification list with the server's list. A null body, a failed status
    /// or an exception leaves the stored list unchanged and returns false.
    /// </summary>
    public async Task<bool> GetNotifications()
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendGetAsync("Notification");

                if (postResponse.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");

                    await postResponse.Content.ReadAsStringAsync();
                    if (postResponse.IsSuccessStatusCode)
                    {
                        var result = await postResponse.Content.ReadFromJsonAsync<List<Notification>>(JsonOptions)
                            .ConfigureAwait(false);
                        if (result != null)
                        {
                            StorageManager.Instance.NOTIFICATIONS.Set(result);
                            return true;
                        }
                    }
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Fetches versions filtered by the query string built from data and replaces the stored
    /// version list. It has no login gate and no try block, so HTTP and parse errors reach the
    /// caller, which for HandleCheckForUpdatesAsync logs them.
    /// </summary>
    public async Task<bool> GetAllVersions(GetVersionRequestFilter data)
    {
        string queryString = UrlQueryGenerator.BuildQueryString(data);
        HttpResponseMessage postResponse = await MCSendGetAsync($"Version{queryString}");

        if (postResponse.IsSuccessStatusCode)
        {
            Console.WriteLine("Solicitação POST bem-sucedida!");

            var result = JsonConvert.DeserializeObject<List<MCVersion>>(await postResponse.Content.ReadAsStringAsync());

            if (result != null)
            {
                StorageManager.Instance.VERSIONS.Set(result);
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// Downloads the installer for a version type; for example, a type value of 1 requests
    /// Installer/GetInstallationSetup/1. A non-empty body replaces the previous pending installer
    /// with a new GUID-named file in temp and stores its path in the registry. An empty body or an
    /// error returns false and keeps the earlier stored path.
    /// </summary>
    public async Task<bool> GenerateNewInstallation(MCVersionType_e versionType)
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage response = await MCSendGetAsync($"Installer/GetInstallationSetup/{(int)versionType}");

                if (response.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");

                    byte[] installerBytes = await response.Content.ReadAsByteArrayAsync();

                    if (installerBytes != null && installerBytes.Length > 0)
                    {
                        var prevInstallerPath = RegManager.GetPropValue(MCRegKey_e.PendingInstallationPath);
                        if (File.Exists(prevInstallerPath))
                            File.Delete(prevInstallerPath);

                        var tempInstallerPath = Path.Combine(Path.GetTempPath(), $"sybetia_setup_{Guid.NewGuid()}.exe");
                        File.WriteAllBytes(tempInstallerPath, installerBytes);

                        RegManager.SetPropValue(MCRegKey_e.PendingInstallationPath, tempInstallerPath);
                        return true;
                    }
                }
            }
            catch
            {
                // Ignore errors during installation generation
            }
        }
        return false;
    }

    /// <summary>
    /// Replaces the stored licence list with the server's list; any failure returns false and keeps
    /// the old list.
    /// </summary>
    public async Task<bool> GetLicenses()
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendGetAsync("Information/GetLicenses");

                if (postResponse.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");

                    var result = JsonConvert.DeserializeObject<List<License>>(await postResponse.Content.ReadAsStringAsync());

                    if (result != null)
                    {
                        StorageManager.Instance.LICENSES.Set(result);
                        return true;
                    }
                }
            }
            catch
            {

            }
        }
        return false;
    }


    /// <summary>
    /// Replaces the stored issues with the device's own issues from Issue/Own.
    /// </summary>
    public async Task<bool> GetIssues()
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendGetAsync("Issue/Own");

                if (postResponse.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");

                    var result = JsonConvert.DeserializeObject<List<Issue>>(await postResponse.Content.ReadAsStringAsync());

                    if (result != null)
                    {
                        StorageManager.Instance.ISSUES.Set(result);
                        return true;
                    }
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// The reply body is a JSON boolean that becomes the result, e.g. true gives true. A
    /// non-success status, a device that is not logged in, or an exception gives false.
    /// </summary>
    public async Task<bool> MarkNotificationAsRead(MarkNotificationAsReadRequest request)
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendPostAsync(request, "Notification/MarkNotificationAsRead");

                if (postResponse.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");
                    return JsonConvert.DeserializeObject<bool>(await postResponse.Content.ReadAsStringAsync());
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Posts a null body to the issue's RejectClosure endpoint. On success it shows a
    /// high-importance toast whose text fills ISSUETITLE with the stored issue's title, or with the
    /// id when the issue is not stored. On a 401 it logs in again and, if that succeeds, runs the
    /// whole call once more.
    /// </summary>
    public async Task<bool> RejectIssueClosure(Guid issueId)
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendPostAsync(null, $"Issue/{issueId}/RejectClosure");

                if (postResponse.IsSuccessStatusCode)
                {
                    var issue = StorageManager.Instance.ISSUES.Content.Where(i => i.Id == issueId).FirstOrDefault();
                    var issueTitle = issue != null ? issue.Title : issueId.ToString();
                    Dictionary<string, string> keyValues = new() { { "ISSUETITLE", issueTitle } };

                    var notification = new Notification
                    {
                        Category = NotificationCategories_e.ISSUES,
                        Importance = NotificationImportance_e.High,
                        Title = issueTitle,
                        Description = LocalesManager.InjectPropertyValues(LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_REFUSED_AND_REOPENED_MESSAGE, keyValues)
                    };
                    WINNotificationManager.ThrowNotification(notification);

                    return true;
                }
                else if(postResponse.StatusCode == HttpStatusCode.Unauthorized && await NewLogIn())
                {
                    return await RejectIssueClosure(issueId);
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Fetches product enum values and stores each one wrapped in a NotListedProduct, replacing the
    /// stored list.
    /// </summary>
    async internal Task<bool> GetNotListedProducts()
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendGetAsync("Issue/NotListedProducts");

                if (postResponse.IsSuccessStatusCode)
                {
                    var result = await postResponse.Content.ReadFromJsonAsync<List<Products_e>>();

                    if (result != null)
                    {
                        List<NotListedProduct> notListedProducts = [];
                        foreach (var product in result)
                            notListedProducts.Add(new NotListedProduct() { Product = product });

                        StorageManager.Instance.NOTLISTEDPRODUCTS.Set(notListedProducts);
                        return true;
                    }
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Replaces the stored sections; LoadClient later hands a copy of this list to
    /// SetValidSections.
    /// </summary>
    public async Task<bool> GetSections()
    {
        if (IsLoggedIn)
        {
            try
            {
                HttpResponseMessage postResponse = await MCSendGetAsync("Information/GetSections");

                if (postResponse.IsSuccessStatusCode)
                {
                    Console.WriteLine("Solicitação POST bem-sucedida!");

                    var result = JsonConvert.DeserializeObject<List<Section>>(await postResponse.Content.ReadAsStringAsync());

                    if (result != null)
                    {
                        StorageManager.Instance.SECTIONS.Set(result);
                        return true;
                    }
                }
            }
            catch
            {

            }
        }
        return false;
    }

    /// <summary>
    /// Outcome of a follow-up launch: Ok fills the path, process id and temp folder, and Fail
    /// carries only the error text. HandleUpdateNowAsync reads Success, ExecutablePath, FollowupPid
    /// and Error.
    /// </summary>
    private sealed class FollowupLaunchResult
    {
        public bool Success { get; init; }
        public string? ExecutablePath { get; init; }
        public string? PipeName { get; init; }
        public int? FollowupPid { get; init; }
        public string? TempFolder { get; init; }
        public string? Error { get; init; }

        public static FollowupLaunchResult Ok(string executablePath, int pid, string tempFolder)
        {
            return new FollowupLaunchResult
            {
                Success = true,
                ExecutablePath = executablePath,
                FollowupPid = pid,
                TempFolder = tempFolder
            };
        }

        public static FollowupLaunchResult Fail(string error)
        {
            return new FollowupLaunchResult
            {
                Success = false,
                Error = error
            };
        }
    }
}
