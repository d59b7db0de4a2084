using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Storage;

namespace SybeTia.CCLib.Models
{
    /// <summary>
    /// not listed prod
    /// </summary>
    public class NotListedProduct:License
    {
    }
}
