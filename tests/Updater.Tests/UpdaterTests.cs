using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO.Pipes;
using System.Text;
using SybeTia.Arauto.Client.SharedLib.Passavante;
using SybeTia.Arauto.Passavante.Client;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Models;
using SybeTia.Updater;
using SybeTia.UpdateFollowUp;
using Xunit;

public class UpdaterPipeTests : IAsyncLifetime
{
    private readonly UpdaterBackgroundService _updater = new();
    private readonly PassavanteClient _client = new(Consts.Updater_PipeName);
    private readonly BlockingCollection<ArautoMessage> _received = new();
    private readonly string _dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "updater-tests-" + Guid.NewGuid().ToString("N"))).FullName;

    public async Task InitializeAsync()
    {
        await _updater.StartAsync(CancellationToken.None);
        _client.MessageReceived += m => { _received.Add(m); return Task.CompletedTask; };
        for (int i = 0; i < 50 && !await _client.TryConnectToNamedPipeAsync(); i++)
            await Task.Delay(100);
        _client.Start();
    }

    public async Task DisposeAsync()
    {
        await _updater.StopAsync(CancellationToken.None);
        await _client.DisposeAsync();
        Directory.Delete(_dir, true);
    }

    private async Task<ArautoMessage> RequestAsync(string installer, DateTime? scheduleTime = null)
    {
        var request = new ArautoMessage(this, "version:updatenow", new UpdateNowRequestPayload { InstallerFilePath = installer, ScheduleTime = scheduleTime });
        await _client.SendMessageAsync(request);
        return request;
    }

    private UpdateNowResponse? NextResponse(Guid requestId, TimeSpan timeout, List<UpdateInProgressInfo>? steps = null)
    {
        var until = DateTime.Now + timeout;
        while (_received.TryTake(out var m, until - DateTime.Now > TimeSpan.Zero ? until - DateTime.Now : TimeSpan.Zero))
        {
            if (m.EventName == "version:updateInProgress" && m.GetContent<UpdateInProgressInfo>() is { } step && step.RequestId == requestId)
                steps?.Add(step);
            if (m.EventName == "version:updatenow:response" && m.GetContent<UpdateNowResponse>() is { } r && r.RequestId == requestId)
                return r;
        }
        return null;
    }

    private string Installer(string name)
    {
        var marker = Path.Combine(_dir, "ran");
        var path = Path.Combine(_dir, name);
        File.WriteAllText(path, $"#!/bin/sh\ntouch {marker}\n");
        return path;
    }

    [Fact]
    public async Task UnsignedInstallerIsRefusedAndNotRun()
    {
        var request = await RequestAsync(Installer("setup.exe"));
        var steps = new List<UpdateInProgressInfo>();

        var response = NextResponse(request.Id, TimeSpan.FromSeconds(20), steps);

        Assert.NotNull(response);
        Assert.False(response!.Success);
        Assert.Equal("Installer signature validation failed.", response.Message);
        Assert.Equal(new[] { 5, 15, 35, 100 }, steps.Select(s => s.Percentage));
        Assert.DoesNotContain(steps, s => s.Message == "Launching installer.");
        Assert.False(File.Exists(Path.Combine(_dir, "ran")));
        // The refused copy does not stay in the service's own Updates folder.
        Assert.False(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SybeTia", "Updates", "setup.exe")));
    }

    [Fact]
    public async Task MissingInstallerIsAnsweredWithFailure()
    {
        var request = await RequestAsync(Path.Combine(_dir, "none.exe"));

        var response = NextResponse(request.Id, TimeSpan.FromSeconds(20));

        Assert.Equal("Installer file was not found.", response?.Message);
    }

    [Fact]
    public async Task FutureScheduleTimeIsDelayed()
    {
        var request = await RequestAsync(Installer("later.exe"), DateTime.Now.AddSeconds(3));

        Assert.Null(NextResponse(request.Id, TimeSpan.FromSeconds(1.5)));
        Assert.False(NextResponse(request.Id, TimeSpan.FromSeconds(20))?.Success ?? true);
    }

    [Fact]
    public async Task SecondRequestIsAnsweredBusyWhileOneRuns()
    {
        // A FIFO as installer keeps the first update staging until something writes to it.
        var slow = Path.Combine(_dir, "slow.exe");
        Process.Start("mkfifo", slow)!.WaitForExit();
        var first = await RequestAsync(slow);
        var steps = new List<UpdateInProgressInfo>();
        Assert.Null(NextResponse(first.Id, TimeSpan.FromSeconds(1), steps));
        Assert.Contains(steps, s => s.Percentage == 15);

        var second = await RequestAsync(Installer("setup.exe"));
        var busy = NextResponse(second.Id, TimeSpan.FromSeconds(20));
        Process.Start("sh", $"-c \"echo data > {slow}\"")!.WaitForExit();

        Assert.Equal("Another update is already in progress.", busy?.Message);
        Assert.Equal("Installer signature validation failed.", NextResponse(first.Id, TimeSpan.FromSeconds(20))?.Message);
    }
}

public class UpdateFollowUpTests
{
    [Fact]
    public void ArgumentsAreParsedAsKeyValuePairs()
    {
        var options = UpdateFollowUpRuntimeOptions.FromArgs(["--PipeName=progress1", "/installerapp=\"/opt/app x\"", "monitorpid=0", "stray"]);
        Assert.Equal("progress1", options.PipeName);
        Assert.Equal("/opt/app x", options.InstallerAppPath);
        Assert.Null(options.MonitorPid);

        var defaults = UpdateFollowUpRuntimeOptions.FromArgs(["pipename=", "monitorpid=42"]);
        Assert.Equal("MCUpdate_InstallationProgress", defaults.PipeName);
        Assert.Equal(42, defaults.MonitorPid);
    }

    [Theory]
    [InlineData("{\"progress\":100,\"status\":\"Installed\",\"done\":true,\"error\":false}")]
    [InlineData("{\"progress\":40,\"status\":\"Failed\",\"done\":false,\"error\":true}")]
    public async Task WindowShowsProgressLinesAndClosesOnDoneOrError(string lastLine)
    {
        var pipeName = "followup-test-" + Guid.NewGuid().ToString("N");
        using var server = new NamedPipeServerStream(pipeName, PipeDirection.Out, 1, PipeTransmissionMode.Byte, PipeOptions.Asynchronous);
        UpdateFollowUpUI? form = null;
        var ui = new Thread(() =>
        {
            form = new UpdateFollowUpUI(UpdateFollowUpRuntimeOptions.FromArgs([$"pipename={pipeName}"]));
            Application.Run(form);
        });
        ui.SetApartmentState(ApartmentState.STA);
        ui.Start();

        await server.WaitForConnectionAsync().WaitAsync(TimeSpan.FromSeconds(20));
        using var writer = new StreamWriter(server, new UTF8Encoding(false)) { AutoFlush = true };
        await writer.WriteLineAsync("{\"progress\":30,\"status\":\"Copying files\",\"done\":false,\"error\":false}");

        string shown = "";
        for (int i = 0; i < 100 && shown != "30 Copying files"; i++)
        {
            await Task.Delay(100);
            shown = (string)form!.Invoke(new Func<string>(() =>
                $"{form.Controls.OfType<ProgressBar>().Single().Value} {form.Controls.OfType<Label>().First(l => l.Name == "lblStatus").Text}"));
        }
        Assert.Equal("30 Copying files", shown);

        await writer.WriteLineAsync(lastLine);
        Assert.True(ui.Join(TimeSpan.FromSeconds(20)), "the window did not close");
    }
}

public class UpdateToastGatingTests
{
    [Fact]
    public void SnoozeAndCooldownsGateTheUpdateToast()
    {
        var now = DateTime.Now;
        var feature = new MCVersionBase { Version = new Version(99, 0) };
        var patch = new MCVersionBase { Version = new Version(99, 0), IsSecurityPatch = true };
        try
        {
            SettingsManager.RecordSnooze(TimeSpan.FromHours(1));
            Assert.False(SettingsManager.CanNotifyVersion(patch, true, now, false, out var reason));
            Assert.Equal("Update notification is snoozed until a later time.", reason);

            SettingsManager.RecordSnoozeUntil(now.AddMinutes(-1));
            SettingsManager.RecordNotificationShown(now.AddDays(-2));
            Assert.False(SettingsManager.CanNotifyVersion(feature, true, now, true, out reason));
            Assert.Equal("Feature update notification throttled for 7 days.", reason);
            Assert.True(SettingsManager.CanNotifyVersion(patch, false, now, true, out _));
            Assert.True(SettingsManager.CanNotifyVersion(feature, true, now, false, out _));
            Assert.False(SettingsManager.CanNotifyVersion(feature, false, now.AddDays(8), true, out reason));
            Assert.Equal("Version verification is disabled by the user.", reason);

            SettingsManager.RecordNotificationShown(now.AddHours(-2));
            Assert.False(SettingsManager.CanNotifyVersion(patch, true, now, true, out reason));
            Assert.Equal("Security patch notification throttled for 24 hours.", reason);
            Assert.False(SettingsManager.CanNotifyVersion(new MCVersionBase(), true, now, false, out _));
        }
        finally
        {
            SettingsManager.SnoozeUntilDate = null;
            SettingsManager.LastNotifiedDate = null;
        }
    }
}
