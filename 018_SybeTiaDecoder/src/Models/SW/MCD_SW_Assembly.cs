/*
 * Wraps an assembly ModelDoc2 for template paths, with an optional parent assembly and the two
 * quantities that TOTAL_QUANTITY multiplies.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Attributes;
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.sldworks;
using System;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    [MCDExtendedClass(MCDAllowedSWObjectInstanceBlock_e.Assembly)]
    public class MCD_SW_Assembly : IMCD_SW_Assembly
    {
        public MCD_SW_Assembly(ModelDoc2 modelDoc2, IMCD_SW_Assembly parentDoc, int ParentTotalQuantity = 1, int Quantity = 1)
        {
            // A null model fails here, so SwModel is set at construction and changes only through
            // its public setter.
            SwModel = modelDoc2 ?? throw new ArgumentNullException(nameof(modelDoc2), "ModelDoc2 cannot be null");
            PARENTDOC = parentDoc;
            QUANTITY = Quantity;
            PARENT_TOTAL_QUANTITY = ParentTotalQuantity;
        }
        [Attributes.MCDIgnoreProperty]
        public ModelDoc2 SwModel { get; set; }
        public IMCD_SW_Assembly PARENTDOC { get; set; }
        /// <summary>
        /// Hidden from template paths, while QUANTITY and the derived TOTAL_QUANTITY stay
        /// reachable.
        /// </summary>
        [Attributes.MCDIgnoreProperty]
        public int PARENT_TOTAL_QUANTITY { get; private set; }
        public int QUANTITY { get; private set; }
    }
}
