/*
 * Reads custom properties for a drawing sheet from the model shown in the sheet's property view.
 * The private getter picks that view and its referenced document. The indexer then tries the
 * active configuration's properties before the document's generic ones.
 */
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.sldworks;
using System;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    public class MCD_SW_Sheet_Properties
    {
        [Attributes.MCDIgnoreProperty]
        private IMCD_SW_Sheet SheetObj { get; set; }
        public MCD_SW_Sheet_Properties(IMCD_SW_Sheet sheetObj)
        {
            SheetObj = sheetObj;
        }

        [Attributes.MCDIgnoreProperty]
        private ModelDoc2 SheetModelDoc2CustomPropertiesTarget
        {
            get
            {
                // CustomPropertyView names the view whose model supplies the properties. The value
                // "Default" takes the first View found instead.
                var PropName =  SheetObj.SwSheet.CustomPropertyView;
                var aview = (object[])SheetObj.SwSheet.GetViews();
                // TakeTargetView
                View TargetView = null;
                foreach (var item in aview)
                {
                    var solidWorksView = item as View;
                    if (solidWorksView is not null && (PropName == "Default" || solidWorksView.GetName2() == PropName))
                    {
                        TargetView = solidWorksView;
                        break;
                    }
                }
                if (TargetView is not null)
                {
                    if (TargetView.ReferencedDocument.ConfigurationManager.ActiveConfiguration.Name != TargetView.ReferencedConfiguration)
                    {
                        // Switching the referenced document to the view's configuration makes the
                        // later active-configuration read match what the view shows. This changes
                        // the model's active configuration as a side effect.
                        TargetView.ReferencedDocument.ShowConfiguration2(TargetView.ReferencedConfiguration);
                    }
                    return TargetView.ReferencedDocument;
                }
                return null;
            }
        }
        public string this[string propname]
        {
            get
            {
                // The getter runs up to three times per lookup, each time walking the views again
                // and possibly switching configurations.
                if (SheetModelDoc2CustomPropertiesTarget == null) 
                    return string.Empty;
                
                string ValOut;
                string resEvalOut;
                bool WillBeAlwaysFalse;

                int res;
                res = SheetModelDoc2CustomPropertiesTarget.ConfigurationManager.ActiveConfiguration.CustomPropertyManager.Get6(propname, false, out resEvalOut, out ValOut, out WillBeAlwaysFalse, out WillBeAlwaysFalse);

                if (res == 2)// Value Resoved if I enterd 1 the value not resolved
                {
                    return ValOut;
                }

                int res2;
                // Generic
                res2 = SheetModelDoc2CustomPropertiesTarget.Extension.get_CustomPropertyManager("").Get6(propname, false, out resEvalOut, out ValOut, out WillBeAlwaysFalse, out WillBeAlwaysFalse);
                if (res2 == 2)// Value Resoved if I enterd 1 the value not resolved
                {
                    return ValOut;
                }
                // If All Fails Then Return String Empty
                return string.Empty;
            }
        }
    }
}
