/*
 * Setting is an MCProperty that adds no members of its own.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Storage;
namespace SybeTia.CCLib.Models
{
    public class Setting : MCProperty
    {
    }
}
