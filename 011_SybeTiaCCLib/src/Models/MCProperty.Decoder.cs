using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Models
{
    public partial class MCProperty
    {
        /// <summary>
        /// The decoder editor is offered when the property allows decoder codes of some CAD object.
        /// </summary>
        public bool IsDecoderActive => DecoderAllowedSWObjects.Count > 0;
    }
}
