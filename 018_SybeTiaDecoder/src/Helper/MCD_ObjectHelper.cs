/*
 * Builds the wrapper objects the decoder resolves against from SolidWorks handles. A ModelDoc2
 * becomes a part, assembly or drawing wrapper according to its document type. A Sheet becomes a
 * sheet wrapper. A cut-list folder Feature becomes a cut-list wrapper, which takes the part's
 * total quantity unless a quantity is given.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Models;
using SybeTia.Decoder.Models.SW;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
using System;
using System.Text;

namespace SybeTia.Decoder.Helper
{
    public static partial class MCD_ObjectHelper
    {
        public static Interfaces.IMCD_SW_Doc GenerateDoc(ModelDoc2 modelDoc2, Interfaces.IMCD_SW_Assembly ParentDoc = null,int? parentQuantity =1)
        {
            swDocumentTypes_e docType = GetDocType(modelDoc2);

            switch (docType)
            {
                case swDocumentTypes_e.swDocPART:
                    // Only the parent total is passed, so QUANTITY stays at its default of 1. A
                    // parentQuantity of 3 therefore gives TOTAL_QUANTITY 3.
                    return new MCD_SW_Part(modelDoc2, ParentDoc,parentQuantity ?? 1);
                case swDocumentTypes_e.swDocASSEMBLY:
                    return new MCD_SW_Assembly(modelDoc2, ParentDoc, parentQuantity ?? 1);
                case swDocumentTypes_e.swDocDRAWING:
                    return new MCD_SW_Drawing(modelDoc2);
                default:
                    return null;
            }
        }

        public static swDocumentTypes_e GetDocType(ModelDoc2 modelDoc2)
        {
            var docType = swDocumentTypes_e.swDocNONE;
            if (modelDoc2 is not null)
            {
                // This is ModelDoc2's document-type method returning an int, not object.GetType. A
                // null document keeps swDocNONE, which makes GenerateDoc return null.
                docType = (swDocumentTypes_e)modelDoc2.GetType();
            }
            return docType;
        }

        public static MCD_SW_Sheet GenerateSheet(Interfaces.IMCD_SW_Drawing ParentDoc, Sheet swSheet)
        {
            return new MCD_SW_Sheet(ParentDoc,swSheet);
        }

        public static MCD_SW_CutList GenerateCutList(Interfaces.IMCD_SW_Part ParentDoc, Feature feature,int? parentQuantiy = null)
        {
            try
            {

                if(feature.GetTypeName2() == "CutListFolder")
                {
                    return new MCD_SW_CutList(ParentDoc, feature,parentQuantiy ?? ParentDoc.TOTAL_QUANTITY);
                }
            }
            catch (Exception exp)
            {
                System.Windows.Forms.MessageBox.Show(exp.ToString());
         
            }
            // Reached both for a feature that is not a cut-list folder and after any caught
            // exception, so every failure ends in this ArgumentException.
            throw new ArgumentException("Feature is not a valid CutList feature", nameof(feature));

            
        }
    }

}
