/*
 * Kinds of bridge host, with zero meaning that there is no bridge at all.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCBridgeType_e
    {
        None = 0,
        SldWorksAddin = 1,
        StandAlone = 2,
        Service = 3
    }
}
