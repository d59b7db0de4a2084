/*
 * Identifying device details; Model and UserDomainName carry 128-character limits, ComputerName
 * has none.
 */
using System.ComponentModel.DataAnnotations;

namespace SybeTia.CLib.Models;

public class DeviceProfile
{
    public string ComputerName { get; set; } = string.Empty;

    [MaxLength(128)]
    public string Model { get; set; } = string.Empty;
    [MaxLength(128)]
    public string UserDomainName { get; set; } = string.Empty;
}
