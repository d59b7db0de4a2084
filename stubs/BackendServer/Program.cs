// Stand-in for the vendor's backend server: the HTTP API under /api/ and the SignalR hub /arautoHub, bound to
// 127.0.0.1 (--urls, default http://127.0.0.1:5080). Routes and shapes follow the callers in 019 MCSingletonClient
// and 001 ArautoClient; data is kept by Backend (Backend.cs), the hub is ArautoHub (ArautoHub.cs).
using System.Text.Json;
using System.Text.Json.Nodes;
using BackendServer;

var builder = WebApplication.CreateBuilder(args);
if (string.IsNullOrEmpty(builder.Configuration["urls"]))
    builder.WebHost.UseUrls("http://127.0.0.1:5080");
builder.Logging.AddFilter("Microsoft.AspNetCore", LogLevel.Warning);
builder.Services.ConfigureHttpJsonOptions(o => o.SerializerOptions.PropertyNamingPolicy = null);
builder.Services.AddSingleton<Backend>();
builder.Services.AddSignalR(o => o.MaximumReceiveMessageSize = 4 * 1024 * 1024);

var app = builder.Build();
var backend = app.Services.GetRequiredService<Backend>();

static string? Bearer(HttpContext c)
{
    var header = c.Request.Headers.Authorization.ToString();
    return header.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) ? header[7..].Trim() : null;
}

static async Task<JsonNode?> Body(HttpContext c)
{
    try { return await JsonNode.ParseAsync(c.Request.Body); }
    catch (JsonException) { return null; }
}

// The hub takes the session token from the access_token query (or a bearer header); an unknown one gets 401.
app.Use(async (c, next) =>
{
    if (c.Request.Path.StartsWithSegments("/arautoHub")
        && backend.DeviceForToken(c.Request.Query["access_token"].FirstOrDefault() ?? Bearer(c)) == null)
    {
        c.Response.StatusCode = StatusCodes.Status401Unauthorized;
        return;
    }
    await next();
});

var api = app.MapGroup("/api");

// Routes mapped on "auth" need a known bearer token, else they answer 401.
var auth = api.MapGroup("").AddEndpointFilter(async (ctx, next) =>
{
    var device = backend.DeviceForToken(Bearer(ctx.HttpContext));
    if (device == null) return Results.Unauthorized();
    ctx.HttpContext.Items["device"] = device;
    return await next(ctx);
});
static Device Dev(HttpContext c) => (Device)c.Items["device"]!;

api.MapPost("/Auth/Signup", async Task<IResult> (HttpContext c) => Results.Json(backend.SignUp(await Body(c)).Id.ToString()));

api.MapPost("/Auth/LogInWindows", async Task<IResult> (HttpContext c) =>
{
    Guid[]? ids = null;
    try { ids = (await Body(c))?.Deserialize<Guid[]>(); } catch (JsonException) { }
    var (status, body) = backend.LogIn(ids);
    return Results.Json(body, statusCode: status);
});

auth.MapGet("/Auth/Status", () => Results.Ok());

api.MapPost("/Auth/LogOut", IResult (HttpContext c) => backend.LogOut(Bearer(c)) ? Results.Ok() : Results.Unauthorized());

auth.MapGet("/Information/GetLocales", () => Results.Json(backend.Section("locales")));

auth.MapGet("/Information/GetSupport", () =>
    Results.File(File.ReadAllBytes(Path.Combine(backend.FilesFolder, "support.bin")), "application/octet-stream", "support.exe"));

auth.MapGet("/Information/GetSections", () => Results.Json(backend.Section("sections")));

auth.MapPost("/Information/LoadClient", async Task<IResult> (HttpContext c) => Results.Json(backend.Load(Dev(c), await Body(c))));

auth.MapPost("/Log/Submit", async Task<IResult> (HttpContext c) =>
{
    var log = await Body(c);
    if (log is not JsonObject) return Results.BadRequest();
    backend.AddLog(Dev(c), log);
    return Results.Ok();
});

// Not called by the clients: lets tests see the submitted logs (HTTP and hub).
api.MapGet("/Log", () => Results.Json(backend.Logs()));

auth.MapPost("/Notification/MarkNotificationAsRead", async Task<IResult> (HttpContext c) =>
{
    var body = await Body(c);
    if (!Guid.TryParse(body?["Identifier"]?.ToString(), out var id)) return Results.BadRequest();
    backend.MarkRead(Dev(c), id);
    return Results.Json(true);
});

auth.MapPost("/Notification/Answer", async Task<IResult> (HttpContext c) =>
{
    var body = await Body(c);
    var answer = body?["Answer"]?.ToString();
    if (string.IsNullOrWhiteSpace(answer)) return Results.BadRequest();
    backend.Answer(Dev(c), body!["Identifier"], answer);
    return Results.Ok();
});

// GetVersionRequestFilter as a query: FilterTypes[0]=2&FilterTypes[1]=1 (or FilterTypes=[] for none).
auth.MapGet("/Version", IResult (HttpContext c) => Results.Json(backend.Versions(Backend.ParseTypes(
    c.Request.Query.Where(q => q.Key.StartsWith("FilterTypes", StringComparison.OrdinalIgnoreCase)).SelectMany(q => q.Value.Select(v => v))))));

// The installer of the newest version of a type; the file served is a stand-in and is not signed.
auth.MapGet("/Installer/GetInstallationSetup/{type}", (string type) =>
    Backend.ParseTypes([type]) is [var t] && backend.Versions([t]).Count > 0
        ? Results.File(File.ReadAllBytes(Path.Combine(backend.FilesFolder, "setup.bin")), "application/octet-stream", "setup.exe")
        : Results.NotFound());

app.MapHub<ArautoHub>("/arautoHub");

app.Run();
