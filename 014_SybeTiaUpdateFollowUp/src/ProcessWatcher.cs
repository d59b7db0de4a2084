/*
 * Raises AutoClose when a watched process ends, either by PID through the process Exited event or
 * by executable path or name through a one-second polling task. Handlers may run on thread-pool
 * threads. A target that cannot be found raises AutoClose at once instead of waiting.
 */
using System.Diagnostics;

namespace SybeTia.UpdateFollowUp;

public class AutoCloseEventArgs : EventArgs
{
    public int ProcessId { get; }
    public string ProcessPath { get; }
    public DateTime ExitTime { get; }

    public AutoCloseEventArgs(int processId, string processPath)
    {
        ProcessId = processId;
        ProcessPath = processPath;
        ExitTime = DateTime.Now;
    }
}

public partial class ProcessWatcher
{
    public event EventHandler<AutoCloseEventArgs> AutoClose;

    public void WatchByPid(int pid)
    {
        string path;
        try
        {
            var process = Process.GetProcessById(pid);
            path = GetProcessPath(process);
            // Without this the Exited event is never raised; the handler disposes the Process once
            // it fires.
            process.EnableRaisingEvents = true;
            process.Exited += (sender, e) =>
            {
                OnAutoClose(new AutoCloseEventArgs(pid, path));
                process.Dispose();
            };
        }
        catch (ArgumentException)
        {
            // GetProcessById throws ArgumentException for an unknown PID, so the watch completes
            // immediately with a message in place of the path.
            OnAutoClose(new AutoCloseEventArgs(pid, "Process not found or already closed"));
        }
    }

    public void WatchByPathOrName(string pathOrName)
    {
        Task.Run(async () =>
        {
            int? targetPid = FindProcessPid(pathOrName);
            if (targetPid == null)
            {
                // PID -1 marks that no matching process was running when the watch began.
                OnAutoClose(new AutoCloseEventArgs(-1, pathOrName));
                return;
            }
            while (IsProcessRunning(targetPid.Value))
            {
                await Task.Delay(1000);
            }
            OnAutoClose(new AutoCloseEventArgs(targetPid.Value, pathOrName));
        });
    }

    protected virtual void OnAutoClose(AutoCloseEventArgs e)
    {
        AutoClose?.Invoke(this, e);
    }

    private int? FindProcessPid(string pathOrName)
    {
        string targetFileName = Path.GetFileName(pathOrName).ToLower();
        foreach (var p in Process.GetProcesses())
        {
            try
            {
                // Matches on the name without extension: for "C:\Apps\tool.exe" the target is
                // "tool", compared case-insensitively with each ProcessName.
                if (p.ProcessName.Equals(Path.GetFileNameWithoutExtension(targetFileName), StringComparison.OrdinalIgnoreCase))
                {
                    // An argument holding a directory separator must also match the process's full
                    // path; a bare name returns the first process with that name.
                    if (pathOrName.Contains(Path.DirectorySeparatorChar))
                    {
                        string procPath = GetProcessPath(p);
                        if (!string.IsNullOrEmpty(procPath) && procPath.Equals(pathOrName, StringComparison.OrdinalIgnoreCase))
                            return p.Id;
                    }
                    else
                    {
                        return p.Id;
                    }
                }
            }
            catch { }
        }
        return null;
    }

    private bool IsProcessRunning(int pid)
    {
        try
        {
            Process p = Process.GetProcessById(pid);
            return !p.HasExited;
        }
        catch
        {
            // Any lookup failure counts as exited, which ends the polling loop.
            return false;
        }
    }
}
