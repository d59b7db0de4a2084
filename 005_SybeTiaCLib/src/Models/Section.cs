using SybeTia.CLib.Const;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Pairs a section with the product licenses it requires.
    /// </summary>
    public class Section
    {

        /// <summary>
        /// <inheritdoc cref="Sections_e"/>
        /// </summary>
        public Sections_e Id { get; set; }


        /// <summary>
        /// Required slws licenses for use this section
        /// </summary>
        public Products_e[] RequiredLicenses { get; set; }
    }
}
