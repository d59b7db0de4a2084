/*
 * Declares a public class that has no members.
 */
namespace SybeTia.CLib.Helpers
{
    public class EnumHelper
    {
    }
}
