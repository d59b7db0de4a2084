/*
 * Wraps a drawing ModelDoc2 for template paths. It has no parent or quantities, a null model fails
 * at construction, and SwModel is hidden from path resolution.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Attributes;
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.sldworks;
using System;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    [MCDExtendedClass(MCDAllowedSWObjectInstanceBlock_e.Drawing)]
    public class MCD_SW_Drawing: IMCD_SW_Drawing
    {
        public MCD_SW_Drawing(ModelDoc2 modelDoc2)
        {
            SwModel = modelDoc2 ?? throw new ArgumentNullException(nameof(modelDoc2), "ModelDoc2 cannot be null");
        }
        [Attributes.MCDIgnoreProperty]
        public ModelDoc2 SwModel { get; set; }
    }
}
