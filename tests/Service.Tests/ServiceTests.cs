using System.Collections.Concurrent;
using System.Net;
using System.Net.Http.Headers;
using System.Net.Sockets;
using SybeTia.Arauto.Client.Passavante;
using SybeTia.Arauto.Passavante.Client;
using SybeTia.Arauto.SharedLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.Service;
using SybeTia.SingletonClient;
using Xunit;

// The client side keeps process-wide state (StorageManager, the registry), so tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>Messages received by a pipe client, taken by event name.</summary>
sealed class Inbox
{
    private readonly BlockingCollection<ArautoMessage> _messages = new();

    public Task Add(ArautoMessage message)
    {
        _messages.Add(message);
        return Task.CompletedTask;
    }

    public ArautoMessage? Next(string eventName, TimeSpan timeout)
    {
        var until = DateTime.Now + timeout;
        while (_messages.TryTake(out var message, until > DateTime.Now ? until - DateTime.Now : TimeSpan.Zero))
            if (message.EventName == eventName)
                return message;
        return null;
    }
}

/// <summary>The backend stand-in, at the address the client reads (SYBETIA_SERVER_ENDPOINT).</summary>
static class StandIn
{
    public static string Endpoint => Environment.GetEnvironmentVariable("SYBETIA_SERVER_ENDPOINT")
        ?? throw new InvalidOperationException("Start the backend stand-in and set SYBETIA_SERVER_ENDPOINT (e.g. http://127.0.0.1:5080/).");

    public static async Task<HttpStatusCode> SessionStatus(string token)
    {
        using var http = new HttpClient();
        var request = new HttpRequestMessage(HttpMethod.Get, Endpoint + "api/Auth/Status");
        request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
        using var response = await http.SendAsync(request);
        return response.StatusCode;
    }

    /// <summary>Forgets the device id and session, as on a first start, so the next login signs up.</summary>
    public static void ForgetDevice(string session = "")
    {
        Assert.Equal(Endpoint, StorageManager.Instance.CONFIGS.SERVER_ENDPOINT);
        StorageManager.Instance.AUTH.CurrentDevice.SessionContext.Clear();
        StorageManager.Instance.AUTH.CurrentDevice.Status = DeviceStatus_e.OFFLINE;
        RegManager.SetPropValue(MCRegKey_e.UID, "");
        RegManager.SetPropValue(MCRegKey_e.Session, session);
    }
}

public class PassavanteTests
{
    [Fact]
    public async Task MessagesGoBothWaysBetweenServerAndClient()
    {
        var pipeName = "SybeTiaTests_" + Guid.NewGuid().ToString("N");
        await using var server = new PassavanteServer(pipeName);
        var fromClient = new TaskCompletionSource<(Guid Sender, ArautoMessage Message)>();
        server.MessageReceived += (sender, message) => { fromClient.TrySetResult((sender, message)); return Task.CompletedTask; };
        server.Start();
        await using var client = new PassavanteClient(pipeName);
        var inbox = new Inbox();
        client.MessageReceived += inbox.Add;

        Assert.True(await client.TryConnectToNamedPipeAsync());
        client.Start();
        Assert.True(client.IsStarted);
        var request = new ArautoMessage { SenderName = "Client", EventName = "log:submit" };
        request.SetContent(new Log { Name = "MC-TEST", Value = "pipe çãé" });
        await client.SendMessageAsync(request);
        Assert.Same(fromClient.Task, await Task.WhenAny(fromClient.Task, Task.Delay(TimeSpan.FromSeconds(10))));
        var (sender, received) = fromClient.Task.Result;
        Assert.Equal(request.Id, received.Id);
        Assert.Equal("pipe çãé", received.GetContent<Log>()!.Value);

        await server.SendMessageToInstanceAsync(sender, received.CreateVariation("server", "log:submit:response", "ok"));
        var answer = inbox.Next("log:submit:response", TimeSpan.FromSeconds(10));
        Assert.Equal("ok", answer?.GetContent<string>());
    }

    [Fact]
    public async Task ClientWithoutServerCannotConnectOrSend()
    {
        await using var client = new PassavanteClient("SybeTiaTests_" + Guid.NewGuid().ToString("N"));

        Assert.False(await client.TryConnectToNamedPipeAsync());
        Assert.ThrowsAny<Exception>(() => client.Start());
        Assert.False(client.IsStarted);
        await Assert.ThrowsAsync<InvalidOperationException>(() => client.SendMessageAsync(new ArautoMessage()));
    }
}

public class ArautoMediatorTests
{
    [Fact]
    public async Task EachDirectionReachesItsOwnHandler()
    {
        var mediator = new ArautoMediator();
        mediator.RegisterServiceHandler((m, ct) => Task.FromResult(ArautoMediatorResponse.Ok("service " + m.EventName)));
        mediator.RegisterArautoHandler((m, ct) => Task.FromResult(ArautoMediatorResponse.Ok("hub " + m.EventName)));
        ArautoMessage? forwarded = null;
        mediator.OnArautoMessageReceived += m => { forwarded = m; return Task.CompletedTask; };
        var fromHub = new ArautoMessage { EventName = "notification:new" };

        Assert.Equal("service a", (await mediator.SendToServiceAsync(new ArautoMessage { EventName = "a" })).Data);
        Assert.Equal("hub b", (await mediator.SendToArautoAsync(new ArautoMessage { EventName = "b" })).Data);
        await mediator.ForwardArautoMessageToServiceAsync(fromHub);
        Assert.Same(fromHub, forwarded);
    }

    [Fact]
    public async Task MissingOrFailingHandlerAnswersWithAnError()
    {
        var mediator = new ArautoMediator();
        var message = new ArautoMessage();
        mediator.RegisterServiceHandler((m, ct) => throw new InvalidOperationException("handler failed"));

        var missing = await mediator.SendToArautoAsync(message);
        var failed = await mediator.SendToServiceAsync(message);

        Assert.False(missing.Success);
        Assert.Equal(message.Id.ToString(), missing.RequestId);
        Assert.False(failed.Success);
        Assert.Contains("handler failed", failed.ErrorMessage);
    }
}

public class BackendAuthTests
{
    [Fact]
    public async Task NewDeviceSignsUpAndLogsIn()
    {
        StandIn.ForgetDevice();
        var client = new MCSingletonClient(new ArautoMediator());

        Assert.True(await client.LogIn());

        Assert.True(Guid.TryParse(RegManager.GetPropValue(MCRegKey_e.UID), out var deviceId));
        Assert.Equal(deviceId, StorageManager.Instance.AUTH.CurrentDevice.Id);
        Assert.Equal(HttpStatusCode.OK, await StandIn.SessionStatus(RegManager.GetPropValue(MCRegKey_e.Session)));
    }

    [Fact]
    public async Task RefusedSessionIsRenewedByANewLogin()
    {
        StandIn.ForgetDevice();
        var client = new MCSingletonClient(new ArautoMediator());
        Assert.True(await client.LogIn());
        RegManager.SetPropValue(MCRegKey_e.Session, "stale-token");

        Assert.True(await client.LogIn());

        var token = RegManager.GetPropValue(MCRegKey_e.Session);
        Assert.NotEqual("stale-token", token);
        Assert.Equal(HttpStatusCode.Unauthorized, await StandIn.SessionStatus("stale-token"));
        Assert.Equal(HttpStatusCode.OK, await StandIn.SessionStatus(token));
    }
}

public class ServiceRelayTests
{
    private static (PassavanteClient Client, Inbox Inbox) Connect()
    {
        var client = new PassavanteClient(null);
        var inbox = new Inbox();
        client.MessageReceived += inbox.Add;
        client.Start();
        return (client, inbox);
    }

    [Fact]
    public async Task PipeRequestReachesTheHubAndTheAnswerReturnsToTheAskingClientOnly()
    {
        // The hub connection is built with a refused token, so it only opens through the 401 path
        // that logs in again and rebuilds it.
        StandIn.ForgetDevice("stale-token");
        var mediator = new ArautoMediator();
        var service = new MCService(mediator);
        var connection = new MCArautoConnection(mediator);
        using var stop = new CancellationTokenSource();
        await connection.StartAsync(stop.Token);
        await service.StartAsync(stop.Token);
        var (asking, askingInbox) = Connect();
        var (other, otherInbox) = Connect();
        try
        {
            await asking.SendMessageAsync(new ArautoMessage { SenderName = "Client", EventName = "license:getOwn" });

            var answer = askingInbox.Next("license:getOwn:response", TimeSpan.FromSeconds(90));
            Assert.NotNull(answer);
            Assert.True(Guid.TryParse(answer!.ContextReference, out _));
            // The stand-in refuses every licence: the answer holds none.
            Assert.Empty(answer.GetContent<List<License>>()!);
            Assert.Null(otherInbox.Next("license:getOwn:response", TimeSpan.FromSeconds(2)));
        }
        finally
        {
            await asking.DisposeAsync();
            await other.DisposeAsync();
            stop.Cancel();
            await connection.StopAsync(CancellationToken.None);
            await service.StopAsync(CancellationToken.None);
        }
    }
}

public class UpdateNowTests
{
    [Fact]
    public async Task TheInstallerOfTheTypeTheClientSendsIsDownloaded()
    {
        // A server of the test's own, which tells which installer the service asks for.
        var port = new TcpListener(IPAddress.Loopback, 0);
        port.Start();
        var endpoint = $"http://127.0.0.1:{((IPEndPoint)port.LocalEndpoint).Port}/";
        port.Stop();
        using var server = new HttpListener();
        server.Prefixes.Add(endpoint);
        server.Start();
        var asked = Task.Run(async () =>
        {
            var context = await server.GetContextAsync();
            context.Response.OutputStream.Write([1], 0, 1);
            context.Response.Close();
            return context.Request.Url.AbsolutePath;
        });
        var configs = StorageManager.Instance.CONFIGS;
        var standIn = configs.SERVER_ENDPOINT;
        configs.SERVER_ENDPOINT = endpoint;
        try
        {
            RegManager.SetPropValue(MCRegKey_e.UpdateType, MCVersionType_e.Stable.ToString());
            StorageManager.Instance.AUTH.CurrentDevice.Status = DeviceStatus_e.ACTIVE;
            var mediator = new ArautoMediator();
            _ = new MCSingletonClient(mediator);
            // As the client's DataController.UpdateNow sends it.
            var request = new ArautoMessage { SenderName = "DataController", EventName = "version:updatenow" };
            request.SetContent(new { versionType = (int)MCVersionType_e.Latest });

            await mediator.ForwardArautoMessageToServiceAsync(request);

            Assert.Equal("/api/Installer/GetInstallationSetup/1", await asked);
        }
        finally
        {
            configs.SERVER_ENDPOINT = standIn;
        }
    }
}
