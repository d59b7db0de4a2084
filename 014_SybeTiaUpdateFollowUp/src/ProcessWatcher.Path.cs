using System.Diagnostics;

namespace SybeTia.UpdateFollowUp;

public partial class ProcessWatcher
{
    /// <summary>
    /// The executable path of the process, or an empty string when it cannot be read (access
    /// denied, process gone).
    /// </summary>
    private static string GetProcessPath(Process process)
    {
        try
        {
            return process.MainModule?.FileName ?? string.Empty;
        }
        catch
        {
            return string.Empty;
        }
    }
}
