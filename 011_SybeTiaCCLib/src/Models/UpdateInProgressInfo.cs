using System;

namespace SybeTia.CCLib.Models;

/// <summary>
/// Information about ongoing installation/update operations
/// </summary>
public class UpdateInProgressInfo
{
    /// <summary>Unique identifier for the request</summary>
    public Guid RequestId { get; set; }

    /// <summary>Whether installation is in progress</summary>
    public bool InProgress { get; set; }

    /// <summary>Progress percentage (0-100)</summary>
    public int Percentage { get; set; }

    /// <summary>Current installation message</summary>
    public string Message { get; set; }

    /// <summary>Path where installed new version should be located</summary>
    public string FilePath { get; set; }
}
