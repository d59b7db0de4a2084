// Stand-in for the vendor's backend server: the SignalR hub /arautoHub. Each client event is a hub method taking an
// ArautoMessage; replies go to the caller as "<event>:response" (device:load -> device:statusUpdate) with the same
// ContextReference, and a JSONPayload the clients read with Newtonsoft (PascalCase, enums as numbers).
using System.Text.Json;
using System.Text.Json.Nodes;
using Microsoft.AspNetCore.SignalR;

namespace BackendServer;

public sealed class ArautoMessage
{
    public Guid Id { get; set; } = Guid.NewGuid();
    public string SenderName { get; set; } = "server";
    public string ContextReference { get; set; } = "";
    public string EventName { get; set; } = "generic";
    public string JSONPayload { get; set; } = "";
    public DateTime SentAt { get; set; } = DateTime.UtcNow;
}

public sealed class ArautoHub(Backend backend) : Hub
{
    // The token was checked when the connection opened; a session ended since (Auth/LogOut) is refused here.
    Device Caller() => backend.DeviceForToken(Context.GetHttpContext()?.Request.Query["access_token"].FirstOrDefault())
        ?? throw new HubException("401 Unauthorized: unknown session.");

    static JsonNode? Payload(ArautoMessage m)
    {
        try { return string.IsNullOrWhiteSpace(m.JSONPayload) ? null : JsonNode.Parse(m.JSONPayload); }
        catch (JsonException) { return null; }
    }

    Task Reply(ArautoMessage request, string eventName, object? content) => Clients.Caller.SendAsync(eventName, new ArautoMessage
    {
        ContextReference = request.ContextReference,
        EventName = eventName,
        JSONPayload = JsonSerializer.Serialize(content, Backend.Wire)
    });

    // A reply that needs only a known session: the content is made once the caller is checked.
    Task ReplyToKnown(ArautoMessage m, string eventName, Func<object?> content)
    {
        Caller();
        return Reply(m, eventName, content());
    }

    Task ReplyCatalogue(ArautoMessage m, string eventName, string name) => ReplyToKnown(m, eventName + ":response", () => backend.Section(name));

    [HubMethodName("section:appLoad")] public Task SectionAppLoad(ArautoMessage m) => ReplyCatalogue(m, "section:appLoad", "sections");
    [HubMethodName("solution:getAll")] public Task SolutionGetAll(ArautoMessage m) => ReplyCatalogue(m, "solution:getAll", "solutions");
    [HubMethodName("training:getAll")] public Task TrainingGetAll(ArautoMessage m) => ReplyCatalogue(m, "training:getAll", "trainings");
    [HubMethodName("webinar:getAll")] public Task WebinarGetAll(ArautoMessage m) => ReplyCatalogue(m, "webinar:getAll", "webinars");
    [HubMethodName("blog:getAll")] public Task BlogGetAll(ArautoMessage m) => ReplyCatalogue(m, "blog:getAll", "blog");

    // The vendor's server decides which products a device holds; the stand-in grants none.
    [HubMethodName("license:getOwn")]
    public Task LicenseGetOwn(ArautoMessage m) => ReplyToKnown(m, "license:getOwn:response", () => Array.Empty<object>());

    [HubMethodName("device:load")]
    public Task DeviceLoad(ArautoMessage m) => Reply(m, "device:statusUpdate", backend.Load(Caller(), Payload(m)));

    [HubMethodName("tool:getOwn")]
    public Task ToolGetOwn(ArautoMessage m) => ReplyToKnown(m, "tool:getOwn:response", backend.Tools);

    [HubMethodName("issue:own")]
    public Task IssueOwn(ArautoMessage m) => Reply(m, "issue:own:response", backend.IssuesOf(Caller()));

    [HubMethodName("issue:createRequest")]
    public Task IssueCreateRequest(ArautoMessage m) => Reply(m, "issue:createRequest:response", backend.CreateIssue(Caller(), Payload(m)));

    [HubMethodName("issue:notListedProducts")]
    public Task IssueNotListedProducts(ArautoMessage m) => ReplyToKnown(m, "issue:notListedProducts:response", backend.NotListedProducts);

    [HubMethodName("version:getAll")]
    public Task VersionGetAll(ArautoMessage m) =>
        ReplyToKnown(m, "version:getAll:response", () => backend.Versions(Backend.ParseTypes(Payload(m))));

    // The newest version of the asked types; the client decides whether it is newer than the one it runs.
    [HubMethodName("version:checkForUpdates")]
    public Task VersionCheckForUpdates(ArautoMessage m) =>
        ReplyToKnown(m, "version:checkForUpdates:response", () => backend.Versions(Backend.ParseTypes(Payload(m))).FirstOrDefault());

    // Reports with no reply (the clients register no handler for one): kept per device.
    [HubMethodName("version:updatenow")] public Task VersionUpdateNow(ArautoMessage m) => Record(m);
    [HubMethodName("version:updatenow:response")] public Task VersionUpdateNowResponse(ArautoMessage m) => Record(m);
    [HubMethodName("version:updateInProgress")] public Task VersionUpdateInProgress(ArautoMessage m) => Record(m);

    Task Record(ArautoMessage m)
    {
        backend.RecordUpdate(Caller(), m.EventName, Payload(m));
        return Task.CompletedTask;
    }

    [HubMethodName("log:submit")]
    public Task LogSubmit(ArautoMessage m)
    {
        backend.AddLog(Caller(), Payload(m));
        return Task.CompletedTask;
    }

    // Sent after each HTTP login; the connection keeps the token it opened with, which stays valid until Auth/LogOut.
    [HubMethodName("device:sessionRenew")]
    public Task DeviceSessionRenew(ArautoMessage m)
    {
        Caller();
        return Task.CompletedTask;
    }
}
