using SybeTia.CLib.Const;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Describes one published app version. ToString shows only the version number.
    /// </summary>
    public class MCVersionBase
    {

        /// <summary>
        /// sybetia Version
        /// </summary>
        public Version Version { get; set; } = new Version(0, 0, 0, 0);


        /// <summary>
        /// <inheritdoc cref="MCVersionType_e"/>
        /// </summary>
        public MCVersionType_e Type { get; set; }


        /// <summary>
        /// Is this a Critical security patch?
        /// </summary>
        public bool IsSecurityPatch { get; set; }


        /// <summary>
        /// <seealso cref="MCVersionType_e"/>
        /// </summary>
        public string TypeText { get; set; } = String.Empty;


        /// <summary>
        /// Instalator download url
        /// </summary>
        public string InstallerUrl { get; set; } = String.Empty;


        /// <summary>
        /// Release date
        /// </summary>
        public string Date { get; set; } = String.Empty;


        public override string ToString() => this.Version.ToString();
    }
}
