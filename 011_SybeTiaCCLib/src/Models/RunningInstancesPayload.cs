/*
 * Carries a count of running instances as its only value.
 */
namespace SybeTia.CCLib.Models;

public class RunningInstancesPayload
{
    public int Count { get; set; }
}
