using System.Collections.Concurrent;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Runtime.CompilerServices;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Models.solidworksapi;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.Client;
using SybeTia.Executer;
using Xunit;

// MCClient keeps process-wide state (MCContext, StorageManager, the service it starts), so tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// The backend stand-in, started for this run on a free port with a store and an app data folder of its own. The
/// service is started by MCClient.Connect (its exe lies beside the client); both are stopped at the end.
/// </summary>
public sealed class StandIn : IAsyncLifetime
{
    private static readonly string Root = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../../../"));
    public static string ServiceExe => Path.Combine(ExeManager.GetServicePath(), "SybeTia.Service.exe");
    public static string Endpoint { get; private set; } = "";
    private Process? _backend;

    public async Task InitializeAsync()
    {
        var data = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SybeTia.Client.Tests." + Guid.NewGuid().ToString("N"))).FullName;
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        Endpoint = $"http://127.0.0.1:{((IPEndPoint)listener.LocalEndpoint).Port}/";
        listener.Stop();
        // Read by the client and by the service it starts, which inherits this environment.
        Environment.SetEnvironmentVariable("SYBETIA_SERVER_ENDPOINT", Endpoint);
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", data);
        Environment.SetEnvironmentVariable("BACKEND_STUB_DATA_DIR", data);
        // The fresh store knows no device: the service signs up again.
        StopService();
        RegManager.SetPropValue(MCRegKey_e.UID, "");
        RegManager.SetPropValue(MCRegKey_e.Session, "");

        var project = Path.Combine(Root, "stubs", "BackendServer");
        var dll = Path.Combine(project, "bin", "Debug", "net10.0", "BackendServer.dll");
        if (!File.Exists(dll))
            Process.Start("dotnet", $"build \"{project}\"")!.WaitForExit();
        _backend = Process.Start(new ProcessStartInfo("dotnet", $"\"{dll}\" --urls {Endpoint}") { UseShellExecute = false });
        await Until.Async(async () => { try { return (await Get("api/Log")).Length > 0; } catch { return false; } });
    }

    public Task DisposeAsync()
    {
        StopService();
        _backend?.Kill();
        return Task.CompletedTask;
    }

    public static async Task<string> Get(string path)
    {
        using var http = new HttpClient();
        return await http.GetStringAsync(Endpoint + path);
    }

    /// <summary>Stops, by process id, the services that MCClient started from this folder.</summary>
    public static void StopService()
    {
        foreach (var dir in Directory.GetDirectories("/proc"))
        {
            string cmdline;
            try { cmdline = File.ReadAllText(Path.Combine(dir, "cmdline")); }
            catch { continue; }
            if (!int.TryParse(Path.GetFileName(dir), out var pid) || !cmdline.Contains(ServiceExe))
                continue;
            using var process = Process.GetProcessById(pid);
            process.Kill();
            process.WaitForExit();
        }
    }
}

[CollectionDefinition("stand-in")]
public class StandInCollection : ICollectionFixture<StandIn> { }

static class Until
{
    public static async Task Async(Func<Task<bool>> done, int seconds = 60, [CallerLineNumber] int line = 0)
    {
        for (var until = DateTime.Now.AddSeconds(seconds); !await done() && DateTime.Now < until;)
            await Task.Delay(200);
        Assert.True(await done(), $"Not done within {seconds} s (line {line}).");
    }

    public static Task Done(Func<bool> done, int seconds = 60, [CallerLineNumber] int line = 0) =>
        Async(() => Task.FromResult(done()), seconds, line);
}

/// <summary>
/// The object the add-in would be: the CAD stand-in's application, the client, and the UI the client reports to
/// (its dispatcher runs each call at once; the calls are recorded).
/// </summary>
public sealed class AddinHost : IMCAppInstance, IMCUserInterface, IMCDispatcher, IMCUI_ControllersManager,
    IMCUI_ToolController, IMCUI_LicenseController, IMCUI_SettingController, IMCUI_SupportController
{
    public readonly MCClient Client = new();
    public readonly SldWorks App = new();
    private readonly ConcurrentQueue<string> _calls = new();

    public AddinHost() => MCContext.APPINSTANCE = this;

    public bool Called(string call) => _calls.Contains(call);

    private Task Record(string call)
    {
        _calls.Enqueue(call);
        return Task.CompletedTask;
    }

    public IMCClient CLIENT => Client;
    public IMCUserInterface USERINTERFACE => this;
    public IMCAppInnerView APPINNERVIEW => null;
    public SWVersion SWVersion => null;
    public SldWorks SWInstance => App;
    public swDocumentTypes_e SWOpenedDocType => swDocumentTypes_e.swDocNONE;

    public IMCDispatcher Dispatcher => this;
    public bool SOLIDWORKS_EVENTS_STATUS_ENABLED { get; set; } = true;
    public bool IsCompleteLoaded => Client.IsLoaded;
    public IMCUI_ControllersManager CONTROLLERS_MANAGER => this;
    public void OnResize_Event(object sender, EventArgs e) { }
    public Task Connect() => Task.CompletedTask;
    public Task OnFinishLoading() => Record("OnFinishLoading");
    public Task IntializeViews() => Task.CompletedTask;
    public Task OnSolidWorksDocTypeChanged(swDocumentTypes_e? NewDocType = null) => Task.CompletedTask;
    public void OnMainSectionContentChange_Click_Event(object? sender, EventArgs e) { }
    public object GetUIElement() => null;
    public void UpdateConnectionStatusMessage(string message) => Record(message);

    public void Invoke(Action action) => action();
    public Task InvokeAsync(Action action)
    {
        action();
        return Task.CompletedTask;
    }
    public Task<T> InvokeAsync<T>(Func<T> function) => Task.FromResult(function());
    public bool CheckAccess() => true;

    public IMCUI_ToolController ToolController => this;
    public IMCUI_LicenseController LicenseController => this;
    public IMCUI_SettingController SettingController => this;
    public IMCUI_SupportController SupportController => this;
    public IMCUI_SolutionController SolutionController => null;
    public IMCUI_BlogController BlogController => null;
    public IMCUI_TrainingController TrainingController => null;
    public IMCUI_WebinarController WebinarController => null;
    public IMCUI_HelpController HelpController => null;
    public IMCUI_PostController PostController => null;
    public IMCUI_SolidCAMBotController SolidCAMBotController => null;
    public IEnumerable<IMCUIControllerBase> CONTROLLERS => [];
    public IMCUIControllerBase IGetSectionController(Sections_e section) => null;
    public object GetSectionController(Sections_e section) => null;
    public void InitializeView(Sections_e section, object contentArea) { }

    public Task ChangeToolTab(string ToolID, MCUIToolTab_e tab) => Record($"ChangeToolTab {ToolID} {tab}");
    public void UpdateLicenseStatusIcon() => Record("UpdateLicenseStatusIcon");
    public Task OnReceivedCheckForUpdatesResponse(MCVersion version) => Record("CheckForUpdatesResponse");
    public Task OnReceivedUpdateNowResponse(UpdateNowResponse response) => Record("UpdateNowResponse");
    public Task OnUpdateInProgress(UpdateInProgressInfo info) => Record("UpdateInProgress");
    public Task SetNewIssue_StatusChange(IssueCreateRequestStatus_e status, string description) => Record($"NewIssue {status}");
    public void OnResize(object sender, EventArgs e) { }
    public void OnToolSectionChange_Click_Event(object sender, EventArgs e) { }
    public Guid Identifier { get; set; }
    public string SearchText => "";
    public Task<bool> ApplyFilter(object filter) => Task.FromResult(true);
    public Task<bool> OnOpen() => Task.FromResult(true);
    public object GetView() => null;
    public void Dispose() { }
}

/// <summary>Each test connects as the add-in does once its task pane is up, on emptied stores.</summary>
[Collection("stand-in")]
public class ClientTests : IAsyncLifetime
{
    private const string SaveStlId = "596DC10E-8882-4716-8D73-CE4F018CD296";
    private readonly AddinHost host = new();
    private MCClient Client => host.Client;
    private static StorageManager Stores => StorageManager.Instance;

    public async Task InitializeAsync()
    {
        Stores.SECTIONS.Clear();
        Stores.LICENSES.Clear();
        Stores.NOTLISTEDPRODUCTS.Clear();
        Assert.True(await Client.Connect(MCAppInstanceType_e.SldWorksAddin));
        await Until.Done(() => Client.IsLoaded);
    }

    public async Task DisposeAsync() => await Client.Disconnect();

    [Fact]
    public async Task ConnectLoadsTheRefusedDeviceAndDisconnectClosesThePipe()
    {
        Assert.True(host.Called("Successfully connected to SybeTia service!"));
        Assert.True(host.Called("OnFinishLoading"));
        Assert.True(Client.IsLoggedIn);
        // The stand-in grants no product: the sections that require one stay closed and no tool is listed.
        var device = Stores.AUTH.CurrentDevice;
        Assert.Equal(DeviceStatus_e.CustomLicense, device.Status);
        Assert.NotEmpty(device.ProductsAccess);
        Assert.DoesNotContain(true, device.ProductsAccess.Values);
        Assert.NotEmpty(Stores.SECTIONS.Content);
        Assert.All(Stores.SECTIONS.Content, s => Assert.Equal(s.RequiredLicenses.Length == 0, device.SectionsAccess[s.Id]));
        Assert.Contains(Stores.SECTIONS.Content, s => s.RequiredLicenses.Length > 0);
        await Until.Done(() => host.Called("UpdateLicenseStatusIcon"));
        Assert.Empty(Stores.LICENSES.Content);
        await Until.Done(() => Stores.NOTLISTEDPRODUCTS.Content.Count > 0);
        Stores.TOOLS.Clear();
        Stores.SOLUTIONS.Clear();
        await Client.DataController.GetSectionInformation(Sections_e.Tools);
        await Client.DataController.GetSectionInformation(Sections_e.Solutions);
        await Until.Done(() => Stores.SOLUTIONS.Content.Count > 0);
        Assert.Empty(Stores.TOOLS.Content);

        Assert.True(await Client.Disconnect());
        Assert.False(await Client.GetLicenses());
    }

    [Fact]
    public async Task SectionInformationFillsTheStores()
    {
        async Task Fills<T>(Sections_e section, BaseStorage<T> store) where T : class
        {
            store.Clear();
            await Client.DataController.GetSectionInformation(section);
            await Until.Done(() => store.Content.Count > 0);
        }

        await Fills(Sections_e.Solutions, Stores.SOLUTIONS);
        await Fills(Sections_e.Training, Stores.TRAININGS);
        await Fills(Sections_e.Webinars, Stores.WEBINARS);
        await Fills(Sections_e.Blog, Stores.BLOG);
        Stores.LOCALES.Clear();
        await Fills(Sections_e.Settings, Stores.VERSIONS);
        await Until.Done(() => Stores.LOCALES.Content.Count > 0);
    }

    [Fact]
    public async Task SupportIssueIsCreatedAndListedLater()
    {
        var title = "Crash " + Guid.NewGuid().ToString("N");
        var issue = new Issue { Title = title, Description = "The assembly closes on save.", PhoneContact = "+351 912345678", RequesterName = "Ana Tester", RelatedProduct = Products_e.SOLIDWORKS };

        await Client.DataController.SendSectionInformation(Sections_e.Support, new MCIssueCreateRequest { requestedIssue = issue });

        // The answer found the issue among the pending ones and moved it into the list.
        await Until.Done(() => host.Called("NewIssue Success"));
        Assert.Contains(Stores.ISSUES.Content, i => i.Title == title);
        Assert.DoesNotContain(Stores.PENDING_ISSUES, i => i.Title == title);
        Stores.ISSUES.Clear();
        await Client.DataController.GetSectionInformation(Sections_e.Support);
        await Until.Done(() => Stores.ISSUES.Content.Any(i => i.Title == title));
    }

    [Fact]
    public async Task UpdateAnswersReachTheClient()
    {
        await Client.DataController.CheckForUpdates();
        await Until.Done(() => host.Called("CheckForUpdatesResponse"));

        await Client.DataController.UpdateNow((int)MCVersionType_e.Stable);
        await Until.Done(() => host.Called("UpdateNowResponse"), 180);
    }

    [Fact]
    public async Task RegisterNewLogAppendsToTheMonthlyFileAndTheStandInKeepsIt()
    {
        var value = "client log " + Guid.NewGuid();

        Assert.True(await Client.Logger.RegisterNewLog(value, "MCC-TEST", LogCategory_e.Information));

        Assert.Contains(value, File.ReadAllText(Path.Combine(CGenerals.AppDataFolder, "Logs", $"LOG_{DateTime.Now:yyyy-MM}.log")));
        await Until.Async(async () => (await StandIn.Get("api/Log")).Contains(value));
    }

    [Fact]
    public async Task ToolsReachTheExecuterAndRunOnTheActiveDocument()
    {
        Task<object> Request(ExecutionRequestType_e type, object? data = null) =>
            Client.ExecuterController.Request(new MCExecutionRequest { ToolID = SaveStlId, Type = type, Data = data });
        // The tool list a licensed device would receive, given here behind the licence check.
        await Client.ExecuterController.Load([new Tool { ID = SaveStlId, Title = "SaveSTL", RequiredSWVersion = "2020", ModuleID = "SaveSTL", AvailabledInProducts = [Products_e.SOLIDWORKS] }]);
        Assert.Contains(Stores.TOOLS.Content, t => t.ID == SaveStlId);

        await Request(ExecutionRequestType_e.Load);
        var entry = ExecuterSingleton.instance.ToolsData.Single(d => d.toolExecuteInstance.ToolData.ID == SaveStlId);
        Assert.Null(await Request(ExecutionRequestType_e.MainView));
        Assert.NotNull(await Request(ExecutionRequestType_e.ConfigView));
        Assert.NotNull(await Request(ExecutionRequestType_e.ConsoleView));
        Assert.Same(LocalesManager.CurrentLocale.SECTIONS.TOOLS.SaveSTL, await Request(ExecutionRequestType_e.Locale));
        var folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
        var config = entry.ToolConfigurations.First();
        config.SetPropertyValue("OUTPUT_FILE_PATH", Path.Combine(folder, "Bracket.STL"));
        await Request(ExecutionRequestType_e.SetConfig, config);
        host.App.AddDocument(new PartDoc(Path.Combine(folder, "Bracket.SLDPRT")));
        await Request(ExecutionRequestType_e.Execute);

        Assert.StartsWith("swDocPART Bracket.SLDPRT", File.ReadAllText(Path.Combine(folder, "Bracket.STL")));
        Assert.True(host.SOLIDWORKS_EVENTS_STATUS_ENABLED);
        await Request(ExecutionRequestType_e.ChangeTab, MCUIToolTab_e.Opened);
        Assert.True(host.Called($"ChangeToolTab {SaveStlId} Opened"));
        var favourite = (await ToolFavouritesManager.GetAll()).Contains(SaveStlId);
        Assert.True((bool)await Request(ExecutionRequestType_e.FavoriteToggle));
        Assert.NotEqual(favourite, (await ToolFavouritesManager.GetAll()).Contains(SaveStlId));
    }
}

[Collection("stand-in")]
public class ConnectFailureTests
{
    [Fact]
    public async Task ConnectReportsTheFailureWhenTheServiceIsStoppedAndAbsent()
    {
        StandIn.StopService();
        var absent = StandIn.ServiceExe + ".absent";
        File.Move(StandIn.ServiceExe, absent);
        try
        {
            var host = new AddinHost();

            Assert.False(await host.Client.Connect(MCAppInstanceType_e.SldWorksAddin));

            Assert.True(host.Called("ERROR: SybeTia service is not installed."));
            Assert.True(host.Called("Failed to establish connection to SybeTia service."));
        }
        finally
        {
            File.Move(absent, StandIn.ServiceExe);
        }
    }
}
