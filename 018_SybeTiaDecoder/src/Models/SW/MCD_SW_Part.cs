/*
 * Wraps a part ModelDoc2 for template paths, linking it to an optional parent assembly and storing
 * quantities for TOTAL_QUANTITY. Cut-list wrappers take that total as their parent total by
 * default.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Attributes;
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.sldworks;
using System;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    [MCDExtendedClass(MCDAllowedSWObjectInstanceBlock_e.Part)]
    public class MCD_SW_Part: IMCD_SW_Part
    {

        public MCD_SW_Part(ModelDoc2 modelDoc2, IMCD_SW_Assembly parentDoc, int ParentTotalQuantity =1, int Quantity = 1)
        {
            SwModel = modelDoc2 ?? throw new ArgumentNullException(nameof(modelDoc2), "ModelDoc2 cannot be null");
            PARENTDOC = parentDoc;
            PARENT_TOTAL_QUANTITY = ParentTotalQuantity;
            QUANTITY = Quantity;
        }



        [Attributes.MCDIgnoreProperty]
        public ModelDoc2 SwModel { get; set; }

        public IMCD_SW_Assembly PARENTDOC { get; set; }
        /// <summary>
        /// Hidden from template paths; only QUANTITY and TOTAL_QUANTITY are reachable.
        /// </summary>
        [Attributes.MCDIgnoreProperty]
        public int PARENT_TOTAL_QUANTITY { get; private set; }
        public int QUANTITY { get; private set; }
    }   
}
