/*
 * Gives a SolidWorks document wrapper its model and a properties helper built from itself.
 */
using SybeTia.Decoder.Models.SW;

namespace SybeTia.Decoder.Interfaces
{

    public interface IMCD_SW_DocWithProperties
    {

        [SybeTia.Decoder.Attributes.MCDIgnoreProperty]
        SolidWorks.Interop.sldworks.ModelDoc2? SwModel { get; set; }

        public MCD_SW_Documents_Properties PROP

        {
            // Each read builds a new helper, and implementers must also implement IMCD_SW_Doc or
            // this cast throws.
            get { return new((IMCD_SW_Doc)this); }
        }




    }
}
