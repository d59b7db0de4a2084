/*
 * Document or object kinds: Assembly, Part, Drawing, CutList and Sheet.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCDAllowedSWObjectInstanceBlock_e
    {
        Assembly, Part, Drawing, CutList, Sheet
    }
}
