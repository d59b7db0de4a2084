using System.Diagnostics;

namespace SybeTia.UpdateFollowUp;

public partial class UpdateFollowUpUI : Form
{
    private readonly UpdateFollowUpRuntimeOptions _runtimeOptions;
    private readonly InstallerProgressReceiver _receiver;
    private readonly ProcessWatcher _processWatcher;
    private int _completed;

    public UpdateFollowUpUI(UpdateFollowUpRuntimeOptions runtimeOptions)
    {
        _runtimeOptions = runtimeOptions;

        // Initialize UI components and setup progress receiver
        InitializeComponent();

        Shown += OnShown;

        _processWatcher = new ProcessWatcher();
        _processWatcher.AutoClose += OnWatcherAutoClose;

        _receiver = new InstallerProgressReceiver(runtimeOptions);
        _receiver.OnProgressReceived += TryApplyMessage;
        _receiver.OnConnected += OnConnected;
        _receiver.OnDisconnected += OnDisconnected;
    }

    // async void is acceptable for event handlers in WinForms as they cannot return Task.
    private async void OnShown(object? sender, EventArgs e)
    {
        // Watchers and the pipe listener start on Shown, once the window handle exists, so a
        // close raised at once (process already gone) can be marshalled to the UI thread.
        if (_runtimeOptions.MonitorPid.HasValue)
        {
            _processWatcher.WatchByPid(_runtimeOptions.MonitorPid.Value);
        }
        if (!string.IsNullOrWhiteSpace(_runtimeOptions.InstallerAppPath))
        {
            _processWatcher.WatchByPathOrName(_runtimeOptions.InstallerAppPath);
        }
        await ListenPipeLoopAsync().ConfigureAwait(false);
    }

    private void OnConnected(object? sender, EventArgs e)
    {
        BeginInvoke(new Action(() => lblStatus.Text = "Connected to updater."));
    }

    private void OnDisconnected(object? sender, EventArgs e)
    {
        BeginInvoke(new Action(() => lblStatus.Text = "Disconnected from updater."));
    }

    private async Task MonitorPidCompletionAsync(CancellationToken token)
    {
        if (!_runtimeOptions.MonitorPid.HasValue)
            return;

        try
        {
            using var monitored = Process.GetProcessById(_runtimeOptions.MonitorPid.Value);
            await monitored.WaitForExitAsync(token).ConfigureAwait(false);

            CompleteAndExit(true, "Update completed.");
        }
        catch (OperationCanceledException)
        {
            // Form closed while monitoring.
        }
        catch
        {
            // ignore monitor failures and keep pipe listener behavior
        }
    }

    private async Task ListenPipeLoopAsync()
    {
        _receiver.Start();

        // Wait forever until app closes
        await Task.Delay(-1);
    }

    private void TryApplyMessage(object? sender, ProgressPipeMessage msg)
    {
        try
        {
            if (msg == null)
                return;

            // Receiver events arrive on a background thread; controls must be updated through the
            // UI thread.
            BeginInvoke(new Action(() =>
            {
                if (!string.IsNullOrWhiteSpace(msg.status))
                    lblStatus.Text = msg.status;

                // ProgressBar.Value throws outside 0..100, so out-of-range values are clamped,
                // e.g. 130 becomes 100.
                var value = Math.Clamp(msg.progress, 0, 100);
                progressBarInstall.Value = value;

                if (msg.done || msg.error)
                    CompleteAndExit(!msg.error, msg.status ?? "Update completed.");
            }));
        }
        catch
        {
            // swallow UI dispatch issues silently
        }
    }

    private void OnWatcherAutoClose(object? sender, AutoCloseEventArgs e)
    {
        // Raised from a background thread; controls and Close are used on the UI thread.
        BeginInvoke(new Action(() => CompleteAndExit(true, $"Monitored process exited. ProcessId: {e.ProcessId}, ProcessPath: {e.ProcessPath}, ExitTime: {e.ExitTime}")));
    }

    private void CompleteAndExit(bool success, string status)
    {
        // Several sources can signal completion; only the first one relaunches and closes.
        if (Interlocked.Exchange(ref _completed, 1) == 1)
            return;

        lblStatus.Text = status;
        if (success)
            progressBarInstall.Value = 100;

        // Relaunch happens before shutdown so the application restarts even if closing fails.
        TryRelaunchMainApp();
        // Stop pipe listener loop immediately to avoid delaying app close.
        _listenCts.Cancel();
        _receiver.Stop();

        // Close whole form/app after completion signal.
        Close();
    }

    private void TryRelaunchMainApp()
    {
        if (string.IsNullOrWhiteSpace(_runtimeOptions.InstallerAppPath))
            return;

        if (!File.Exists(_runtimeOptions.InstallerAppPath))
            return;

        try
        {
            // Shell execute is used and the path is also passed as the argument.
            Process.Start(new ProcessStartInfo
            {
                FileName = _runtimeOptions.InstallerAppPath,
                Arguments = _runtimeOptions.InstallerAppPath ?? string.Empty,
                UseShellExecute = true,
                WorkingDirectory = Path.GetDirectoryName(_runtimeOptions.InstallerAppPath) ?? AppContext.BaseDirectory
            });
        }
        catch
        {
            // Relaunch is best-effort; do not prevent updater UI exit.
        }
    }

    private readonly CancellationTokenSource _listenCts = new();

    protected override void OnFormClosing(FormClosingEventArgs e)
    {
        // Cancels listening when the user or CompleteAndExit closes the window.
        _listenCts.Cancel();
        base.OnFormClosing(e);
    }

    private void UpdateFollowUpUI_Load(object sender, EventArgs e)
    {

    }
}
