using SybeTia.CLib.Helpers;
using System.ComponentModel.DataAnnotations.Schema;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Installed product name together with its version string.
    /// </summary>
    public class SolidWorksProduct
    {

        /// <summary>
        /// Product name, Ex: 'SOLIDWORKS CAM'
        /// </summary>
        public string Name { get; set; } = String.Empty;


        /// <summary>
        /// Product internal version, E.g: '32.5.1'
        /// </summary>
        public string Version { get; set; } = String.Empty;
    }
}
