using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Storage;
namespace SybeTia.CCLib.Models
{
    /// <summary>
    /// Represents version information for an MCversion.
    /// </summary>
    public class MCVersion : MCVersionBase
    {
    }
}
