/*
 * Load message plus the client's locale and current version, a new default instance.
 */
namespace SybeTia.CLib.Models;

public class LoadClientRequest : LoadMessage
{
    public string Locale { get; set; } = string.Empty;
    public MCVersionBase CurrentVersion { get; set; } = new();
}
