/*
 * Wraps a cut-list folder feature of a part. At construction it numbers the folder by its position
 * among the shown, included cut-list folders, and it counts the folder's bodies as QUANTITY. A
 * companion class reads the folder's custom properties by name through an indexer.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Attributes;
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    [MCDExtendedClass(MCDAllowedSWObjectInstanceBlock_e.CutList)]
    public class MCD_SW_CutList : IMCD_SW_CutList
    {
        public int ITEM_NUMBER { get; private set; }

        public MCD_SW_CutList(IMCD_SW_Part parentDoc, SolidWorks.Interop.sldworks.Feature cutListFeature, int ParentTotalQuantity = 1)
        {
            PARENTDOC = parentDoc;
            SwFeature = cutListFeature;
            PARENT_TOTAL_QUANTITY = ParentTotalQuantity;
            // Both calculations read SwFeature and PARENTDOC, so they must run after those are
            // assigned.
            CalcID();
            CalcQuantitfy();
            
        }

        private void CalcQuantitfy()
        {
            
            var bodyFolder = SwFeature.GetSpecificFeature2() as BodyFolder;
            if (bodyFolder is null)
            {
                // A feature that is not a body folder counts as zero bodies, giving a
                // TOTAL_QUANTITY of 0. With 3 bodies and a parent total of 4, the total is 12.
                QUANTITY = 0;
                return;
            }
            QUANTITY = bodyFolder.GetBodyCount();

        }

        private void CalcID()
        {
            var docasPartDoc  = PARENTDOC as IMCD_SW_Doc;
            // The discarded cast makes construction fail when the parent's model is not a part
            // document.
            _ = (PartDoc)(docasPartDoc.SwModel);
            ITEM_NUMBER = 1;
            // Passing false requests all features, not only top-level ones. Folders are matched by
            // name, so if none matches, every counted folder adds to the number.
            foreach (Feature feature in (object[])docasPartDoc.SwModel.FeatureManager.GetFeatures(false))
            {
                if (feature.GetTypeName2() == "CutListFolder")
                {
                    if (feature.Name == SwFeature.Name)
                    {
                        break;
                    }
                    // Example: folders A (shown), B (excluded), then this one, C, give 1 + 1 = 2,
                    // since only A is counted.
                    if (!feature.ExcludeFromCutList && feature.Visible == (int)swVisibilityState_e.swVisibilityStateShown)
                    {
                        ITEM_NUMBER++;
                    }
                }

            }
        }

        public IMCD_SW_Part PARENTDOC { get; set; }
        [Attributes.MCDIgnoreProperty]
        public Feature SwFeature { get; set; }
        [Attributes.MCDIgnoreProperty]
        public int PARENT_TOTAL_QUANTITY { get; private set; }
        public int QUANTITY { get; private set; }
    }

    // properties
    public class MCD_SW_CutList_Properties
    {
        [Attributes.MCDIgnoreProperty]
        private IMCD_SW_CutList CutList { get; set; }
        public MCD_SW_CutList_Properties(IMCD_SW_CutList CutListObj)
        {
            CutList = CutListObj;
        }
        public string this[string propname]
        {
            get
            {
                string ValOut;
                string resEvalOut;

                bool Inherited;
                bool ResLinked;
                int res;
                // Without a property manager on the feature, every name reads as empty.
                if (CutList.SwFeature.CustomPropertyManager is not null)
                {
                    res = CutList.SwFeature.CustomPropertyManager.Get6(propname, false, out resEvalOut, out ValOut, out Inherited, out ResLinked);

                    if (res == 2)// Value Resoved if I enterd 1 the value not resolved
                    {
                        return ValOut;
                    }
                    else
                    {
                        return string.Empty;
                    }
                }
                return string.Empty;
            }
        }
    }
}
