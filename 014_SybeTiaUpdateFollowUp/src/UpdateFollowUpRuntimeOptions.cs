/*
 * Turns key=value command-line arguments into the pipe name, the installer path and the PID to
 * monitor, falling back to a default pipe name.
 */
namespace SybeTia.UpdateFollowUp;

public sealed class UpdateFollowUpRuntimeOptions
{
    private const string DefaultPipeName = "MCUpdate_InstallationProgress";

    public required string PipeName { get; init; }
    public string? InstallerAppPath { get; init; }
    public int? MonitorPid { get; init; }

    public static UpdateFollowUpRuntimeOptions FromArgs(string[] args)
    {
        var map = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        foreach (var raw in args)
        {
            if (string.IsNullOrWhiteSpace(raw))
                continue;

            var splitIndex = raw.IndexOf('=');
            // Skips arguments that have no '=' or that start with '=', since they carry no key.
            if (splitIndex <= 0)
                continue;

            // Keys lose leading dashes or slashes and match case-insensitively, so "--PipeName=x"
            // and "/pipename=x" both set pipename; a later duplicate overwrites an earlier one.
            var key = raw[..splitIndex].Trim().TrimStart('-', '/');
            var value = raw[(splitIndex + 1)..].Trim().Trim('"');
            if (!string.IsNullOrWhiteSpace(key))
                map[key] = value;
        }

        map.TryGetValue("pipename", out var pipeName);
        map.TryGetValue("installerapp", out var installerAppPath);
        map.TryGetValue("monitorpid", out var monitorPidText);

        int? monitorPid = null;
        // Only a positive integer is kept: "monitorpid=0" or "monitorpid=abc" leaves MonitorPid
        // null.
        if (int.TryParse(monitorPidText, out var parsedPid) && parsedPid > 0)
            monitorPid = parsedPid;

        return new UpdateFollowUpRuntimeOptions
        {
            PipeName = string.IsNullOrWhiteSpace(pipeName) ? DefaultPipeName : pipeName,
            InstallerAppPath = string.IsNullOrWhiteSpace(installerAppPath) ? null : installerAppPath,
            MonitorPid = monitorPid,
        };
    }
}
