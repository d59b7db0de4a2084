/*
 * Kinds of tool-controller request data; beyond the undefined zero, only tab changes are defined.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCUIToolControllerRequestDataType_e
    {
        Undefined = 0,
        ChangeToolTab = 1,
    }
}
