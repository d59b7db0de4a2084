/*
 * Full device record that extends the identifying profile with status, hardware details, activity
 * and registry dates and an optional linked user; MaxLength attributes cap the hardware strings
 * for validation.
 */
using System.ComponentModel.DataAnnotations;

namespace SybeTia.CLib.Models;

public class DeviceBase : DeviceProfile
{
    public Guid Id { get; set; } = Guid.Empty;
    /// <summary>
    /// A new device reads as OFFLINE until a status is assigned.
    /// </summary>
    public Const.DeviceStatus_e Status { get; set; } = Const.DeviceStatus_e.OFFLINE;
    public DateTime LastActivityDate { get; set; }
    public Guid Windows { get; set; } = Guid.Empty;
    
    [MaxLength(128)]
    public string Disk { get; set; } = string.Empty;
    
    [MaxLength(128)]
    public string MacAddress { get; set; } = string.Empty;
    
    [MaxLength(128)]
    public string Processor { get; set; } = string.Empty;
    
    [MaxLength(64)]
    public string InstalledAppVersion { get; set; } = string.Empty;
    /// <summary>
    /// userId and RelatedUser are set separately; neither fills the other in this class.
    /// </summary>
    public Guid? userId { get; set; }
    public UserProfile? RelatedUser { get; set; }
    public DateTime RegistryDate { get; set; }
}
