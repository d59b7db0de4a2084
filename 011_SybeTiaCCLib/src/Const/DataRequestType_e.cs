/*
 * Kinds of data request, Undefined or Favourite; Undefined is zero.
 */
namespace SybeTia.CCLib.Const
{
    public enum DataRequestType_e
    {
        Undefined, Favourite
    }
}
