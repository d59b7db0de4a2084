/*
 * None is pinned to 0, so a default value means no instance type.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCAppInstanceType_e
    {
        None = 0,
        SldWorksAddin, StandAlone
    }
}
