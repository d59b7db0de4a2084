using System;

namespace SybeTia.CCLib.Models;

/// <summary>
/// Request payload for "Update Now" operation
/// </summary>
public class UpdateNowRequestPayload
{
    /// <summary>Path to the installer EXE file</summary>
    public string InstallerFilePath { get; set; } = string.Empty;

    /// <summary>Optional: Schedule installation for specific time (null = immediate)</summary>
    public DateTime? ScheduleTime { get; set; }

    /// <summary>Path to executable to run after installation completes (e.g., restart main app)</summary>
    public string? FollowupExecutablePath { get; set; }

    /// <summary>Name of named pipe for progress communication</summary>
    public string? PipeName { get; set; }

    /// <summary>Process ID of parent (Main App)</summary>
    public int? ParentProcessId { get; set; }

    /// <summary>Process ID of installer file (the one being installed)</summary>
    public int? InstallerFileProcessId { get; set; }

    /// <summary>Process ID of followup executable</summary>
    public int? FollowupExecutableProcessId { get; set; }

    /// <summary>Path to the main application executable</summary>
    public string? MainAppExecutablePath { get; set; }
}

/// <summary>
/// Response from update request
/// </summary>
public class UpdateNowResponse
{
    /// <summary>Unique identifier for the request</summary>
    public Guid RequestId { get; set; }

    /// <summary>Whether request was accepted</summary>
    public bool Success { get; set; }

    /// <summary>Human-readable message</summary>
    public string Message { get; set; }

    /// <summary>Error details if Success is false</summary>
    public string? ErrorDetails { get; set; }

    /// <summary>Path to the installed (or being installed) application</summary>
    public string? FilePath { get; set; }

    /// <summary>Scheduled installation time if delayed</summary>
    public DateTime? ScheduledTime { get; set; }
}
