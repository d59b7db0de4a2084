using System.Diagnostics;

namespace SybeTia.Arauto.Client.SharedLib.Passavante;

public sealed class Consts
{
    /// <summary>
    /// The "Global\" prefix puts names in the machine-wide namespace, so sessions share it and only
    /// the suffix separates them.
    /// </summary>
    private const string PipeNamePrefix = @"Global\MCArautoPassavante";

    /// <summary>
    /// Unified named pipe for the SingletonClient and the service.
    /// <br/>The name is SessionId-dependent, allowing multiple clients to run in the same machoine as long as they are from different users.
    /// </summary>
    public static readonly string SingletonClient_Name = $"SCL_{Process.GetCurrentProcess().SessionId}";
    /// <summary>
    /// Both this and SingletonClient_Name end in the current process's session ID, so client and
    /// service must run in the same session to agree on the name. Changing either value breaks the
    /// pairing.
    /// </summary>
    public static readonly string Service_PipeName = $"{PipeNamePrefix}_{SingletonClient_Name}";

    /// <summary>
    /// Named pipe exclusively used by the background updater process **when it runs as a Windows service**
    /// <br/>Note the different behavior: this pipe is shared by all sessions, so only one updater service can bind to it.
    /// <br/>We could have made a session-specific updater service, but that would make it far more complex to stop it during upgrades (and we have to stop it! Else the running process won't necessarily be overwritten).
    /// </summary>
    public static readonly string Updater_PipeName = $@"{PipeNamePrefix}_AutoUpdate";

    /// <summary>
    /// Plain constant because it never varies by session.
    /// </summary>
    public const string Updater_ServiceName = "SybeTia_BackgroundUpdater";
}
