/*
 * Kinds of bridge request, with zero reserved for an undefined type.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCBridgeRequestType_e
    {
        Undefined = 0,
        CurrentDocUpdate = 1,
        SolidWorksInstance = 2,
        ExecuterBytes = 3
    }
}
