/*
 * One JSON line from the progress pipe; property names must match its keys.
 */
namespace SybeTia.UpdateFollowUp;

class ProgressPipeMessage
{
    public int progress {get; set;}
    public string status {get; set;}
    public bool done {get; set;}
    public bool error {get; set;}
}
