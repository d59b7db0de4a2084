// Stand-in for the vendor's backend server: the catalogue (catalogue.json) and the kept data (devices, sessions,
// issues, logs), in memory and in a JSON file (store.json in $BACKEND_STUB_DATA_DIR, else data/ beside the dll).
using System.Security.Cryptography;
using System.Text.Json;
using System.Text.Json.Nodes;

namespace BackendServer;

public sealed class Device
{
    public Guid Id { get; set; }
    public string WindowsId { get; set; } = "";
    public Dictionary<string, string> Hardware { get; set; } = [];
    public string Locale { get; set; } = "";
    public string CurrentVersion { get; set; } = "";
    public int Status { get; set; } = 4; // DeviceStatus_e.ACTIVE
    public DateTime SignedUpAt { get; set; }
    public List<Guid> ReadNotifications { get; set; } = [];
    public List<JsonObject> NotificationAnswers { get; set; } = [];
    public JsonObject UpdateReports { get; set; } = [];
}

public sealed class Session
{
    public string Token { get; set; } = "";
    public Guid DeviceId { get; set; }
    public DateTime CreatedAt { get; set; }
}

public sealed class StoredIssue
{
    public Guid DeviceId { get; set; }
    public JsonObject Issue { get; set; } = [];
}

public sealed class StoredLog
{
    public Guid DeviceId { get; set; }
    public DateTime ReceivedAt { get; set; }
    public JsonNode? Log { get; set; }
}

public sealed class StoreData
{
    public List<Device> Devices { get; set; } = [];
    public List<Session> Sessions { get; set; } = [];
    public List<StoredIssue> Issues { get; set; } = [];
    public List<StoredLog> Logs { get; set; } = [];
}

public sealed class Backend
{
    // PascalCase and enums as numbers, as the clients read them (Newtonsoft, or System.Text.Json case-sensitive).
    public static readonly JsonSerializerOptions Wire = new() { PropertyNamingPolicy = null, PropertyNameCaseInsensitive = true };
    static readonly JsonSerializerOptions FileJson = new() { WriteIndented = true };
    static readonly string[] VersionTypeNames = ["Undefined", "Latest", "Stable", "Obsolete"];

    readonly object _lock = new();
    readonly string _file;
    readonly StoreData _d;
    public JsonObject Catalogue { get; }
    public string FilesFolder { get; }

    public Backend()
    {
        var baseDir = AppContext.BaseDirectory;
        FilesFolder = Path.Combine(baseDir, "files");
        Catalogue = JsonNode.Parse(File.ReadAllText(Path.Combine(baseDir, "catalogue.json")), null,
            new JsonDocumentOptions { CommentHandling = JsonCommentHandling.Skip })!.AsObject();
        var dataDir = Environment.GetEnvironmentVariable("BACKEND_STUB_DATA_DIR") is { Length: > 0 } d ? d : Path.Combine(baseDir, "data");
        Directory.CreateDirectory(dataDir);
        _file = Path.Combine(dataDir, "store.json");
        _d = File.Exists(_file) ? JsonSerializer.Deserialize<StoreData>(File.ReadAllText(_file), FileJson) ?? new() : new();
    }

    void Save() => File.WriteAllText(_file, JsonSerializer.Serialize(_d, FileJson));

    JsonArray Cat(string name) => (JsonArray)Catalogue[name]!.DeepClone();

    public JsonNode Section(string name) => Catalogue[name]!.DeepClone();

    public Device SignUp(JsonNode? body)
    {
        var device = new Device { Id = Guid.NewGuid(), SignedUpAt = DateTime.UtcNow };
        UpdateDevice(device, body);
        device.WindowsId = device.Hardware.GetValueOrDefault("WINDOWS_ID", "");
        lock (_lock) { _d.Devices.Add(device); Save(); }
        return device;
    }

    // LogInWindows: [DeviceId, Windows MachineGuid] -> (HTTP status, LogInResponse).
    public (int Status, object Body) LogIn(Guid[]? ids)
    {
        lock (_lock)
        {
            var device = ids is { Length: > 0 } ? _d.Devices.FirstOrDefault(x => x.Id == ids[0]) : null;
            if (device == null)
                return (404, new { Success = false, Message = "Unknown device.", Session = (object?)null });
            if (ids!.Length > 1 && device.WindowsId.Length > 0 && Guid.TryParse(device.WindowsId, out var w) && w != ids[1])
                return (409, new { Success = false, Message = "The Windows id does not match the device.", Session = (object?)null });
            var session = new Session { Token = NewSecret(32), DeviceId = device.Id, CreatedAt = DateTime.UtcNow };
            _d.Sessions.Add(session);
            Save();
            return (200, new { Success = true, Message = "", Session = new { JwtToken = session.Token, EncryptKey = NewSecret(32), EncryptIV = NewSecret(16) } });
        }
    }

    static string NewSecret(int bytes) => Convert.ToBase64String(RandomNumberGenerator.GetBytes(bytes)).TrimEnd('=').Replace('+', '-').Replace('/', '_');

    public Device? DeviceForToken(string? token)
    {
        if (string.IsNullOrEmpty(token)) return null;
        lock (_lock)
        {
            var session = _d.Sessions.FirstOrDefault(s => s.Token == token);
            return session == null ? null : _d.Devices.FirstOrDefault(x => x.Id == session.DeviceId);
        }
    }

    public bool LogOut(string? token)
    {
        lock (_lock)
        {
            if (_d.Sessions.RemoveAll(s => s.Token == token) == 0) return false;
            Save();
            return true;
        }
    }

    static void UpdateDevice(Device device, JsonNode? body)
    {
        if (body?["HardwareData"] is JsonArray hw)
            device.Hardware = hw.Where(p => p?["Key"] != null).ToDictionary(p => (string)p!["Key"]!, p => p!["Value"]?.ToString() ?? "");
        if (body?["Locale"] is JsonValue locale) device.Locale = locale.ToString();
        if (ParseVersion(body?["CurrentVersion"]?["Version"]) is { } v) device.CurrentVersion = v.ToString();
    }

    // LoadClient / device:load -> LoadResponse {Updated, Loaded, DeviceStatus}. Loaded[i] would be prime for a granted
    // product i: the stand-in grants none, so every entry is a product of two primes.
    public object Load(Device device, JsonNode? request)
    {
        lock (_lock)
        {
            UpdateDevice(device, request);
            Save();
        }
        int[] primes = [2, 3, 5, 7, 11, 13, 17, 19, 23, 29];
        var loaded = Enumerable.Range(0, 128).Select(_ => primes[Random.Shared.Next(primes.Length)] * primes[Random.Shared.Next(primes.Length)]).ToArray();
        var current = Version.TryParse(device.CurrentVersion, out var cv) ? cv : new Version(0, 0, 0, 0);
        var newest = Versions([1, 2]).Select(v => ParseVersion(v["Version"])).Max();
        return new { Updated = newest == null || current >= newest, Loaded = loaded, DeviceStatus = device.Status };
    }

    // No product is granted: only the tools that need none are listed.
    public JsonArray Tools() =>
        new(Cat("tools").Where(t => t!["AvailabledInProducts"] is not JsonArray p || p.Count == 0).Select(t => t!.DeepClone()).ToArray());

    public List<int> NotListedProducts() => Cat("notListedProducts").Select(p => (int)p!).ToList();

    // Version types from a GetVersionRequestFilter (numbers or names); Undefined (0) means the default, Stable.
    public static int[] ParseTypes(IEnumerable<string?> values) => values
        .Select(v => int.TryParse(v, out var n) ? n : Array.FindIndex(VersionTypeNames, t => t.Equals(v, StringComparison.OrdinalIgnoreCase)))
        .Where(n => n >= 0).Select(n => n == 0 ? 2 : n).Distinct().ToArray();

    public static int[] ParseTypes(JsonNode? filter) =>
        ParseTypes(filter?["FilterTypes"] is JsonArray a ? a.Select(x => x?.ToString()) : []);

    // Versions of the given types (all when none), newest first.
    public List<JsonNode> Versions(int[] types) => Cat("versions")
        .Where(v => types.Length == 0 || types.Contains((int)v!["Type"]!))
        .OrderByDescending(v => ParseVersion(v!["Version"])).Select(v => v!.DeepClone()).ToList();

    static Version? ParseVersion(JsonNode? node) => node switch
    {
        JsonValue s when Version.TryParse(s.ToString(), out var v) => v,
        JsonObject o when o["Major"] != null => new Version((int)o["Major"]!, (int)o["Minor"]!, Math.Max(0, (int?)o["Build"] ?? 0), Math.Max(0, (int?)o["Revision"] ?? 0)),
        _ => null
    };

    public List<JsonObject> IssuesOf(Device device)
    {
        lock (_lock) return _d.Issues.Where(i => i.DeviceId == device.Id).Select(i => (JsonObject)i.Issue.DeepClone()).ToList();
    }

    // issue:createRequest -> IssueCreateRequestResponse {Result: the stored issue or null, Message}.
    public object CreateIssue(Device device, JsonNode? payload)
    {
        if (payload is not JsonObject issue)
            return new { Result = (object?)null, Message = "The request holds no issue." };
        string? error = null;
        foreach (var (field, min, max) in new[] { ("Title", 4, 128), ("RequesterName", 4, 256), ("Description", 15, 1024), ("PhoneContact", 9, 32) })
        {
            var length = issue[field]?.ToString().Length ?? 0;
            if (length < min || length > max) { error = $"{field} must have {min} to {max} characters."; break; }
        }
        if (error != null)
            return new { Result = (object?)null, Message = error };
        issue = (JsonObject)issue.DeepClone();
        issue["Id"] = Guid.NewGuid();
        issue["Status"] = 1; // IssueStatus_e.Opened
        issue["RegistryDate"] = DateTime.Now;
        lock (_lock) { _d.Issues.Add(new StoredIssue { DeviceId = device.Id, Issue = issue }); Save(); }
        return new { Result = issue.DeepClone(), Message = "Issue registered." };
    }

    public void AddLog(Device device, JsonNode? log)
    {
        lock (_lock) { _d.Logs.Add(new StoredLog { DeviceId = device.Id, ReceivedAt = DateTime.UtcNow, Log = log?.DeepClone() }); Save(); }
    }

    public List<StoredLog> Logs()
    {
        lock (_lock) return _d.Logs.ToList();
    }

    public void MarkRead(Device device, Guid id)
    {
        lock (_lock) { if (!device.ReadNotifications.Contains(id)) device.ReadNotifications.Add(id); Save(); }
    }

    public void Answer(Device device, JsonNode? identifier, string answer)
    {
        lock (_lock) { device.NotificationAnswers.Add(new JsonObject { ["Identifier"] = identifier?.DeepClone(), ["Answer"] = answer, ["Date"] = DateTime.UtcNow }); Save(); }
    }

    // version:updatenow, version:updatenow:response and version:updateInProgress: the last report of each, per device.
    public void RecordUpdate(Device device, string eventName, JsonNode? payload)
    {
        lock (_lock) { device.UpdateReports[eventName] = new JsonObject { ["Date"] = DateTime.UtcNow, ["Payload"] = payload?.DeepClone() }; Save(); }
    }
}
