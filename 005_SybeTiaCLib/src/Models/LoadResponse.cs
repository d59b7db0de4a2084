/*
 * Load result: update flag, loaded numbers and device status, defaulting to OFFLINE.
 */
namespace SybeTia.CLib.Models;

public class LoadResponse
{
    public bool Updated { get; set; }
    public int[] Loaded { get; set; } = [];
    public Const.DeviceStatus_e DeviceStatus { get; set; } = Const.DeviceStatus_e.OFFLINE;
}
