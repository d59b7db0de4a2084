/*
 * Named entity with a short name defaulting to empty; Name has no default.
 */
namespace SybeTia.CLib.Models;
public class Entity
{
    public string Name { get; set; }
    public string ShortName { get; set; } = string.Empty;
}
