/*
 * Version query filter whose type list defaults to one Stable entry.
 */
namespace SybeTia.CLib.Models;

public class GetVersionRequestFilter
{
    public Const.MCVersionType_e[] FilterTypes { get; set; } = new[] { Const.MCVersionType_e.Stable };
}
