/*
 * Kinds of client request (data, execution or log), with zero undefined.
 */
namespace SybeTia.CCLib.Const
{
    public enum MCClientRequestType_e
    {
        Undefined = 0,
        Data = 1,
        Exec = 2,
        Log = 3,
    }
}
