/*
 * Controller request aimed at one section, adding a required target to the inherited action and
 * data.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib.Const;

namespace SybeTia.CCLib.Models
{
    public class MCUISectionsRequest : MCUIControllerRequestBase
    {
        public required Sections_e TargetSection { set; get; }
    }
}
