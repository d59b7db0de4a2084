using SybeTia.Decoder.Models.SW;
using SolidWorks.Interop.sldworks;
using System.Text;

namespace SybeTia.Decoder.Interfaces
{
    /// <summary>
    /// Adds the active configuration accessor to documents that carry quantities.
    /// </summary>
    public interface IMCD_SW_DocWithConfigs : IMCD_SW_CompWithQuantities
    {
        [Attributes.MCDIgnoreProperty]
        ModelDoc2 SwModel { get; set; }
        /// <summary>
        /// The Active Configuration Accessor Of The Related Doc Class.
        /// </summary>
        public MCD_SW_Documents_Configurations CFG
        {
            get
            {
                return new MCD_SW_Documents_Configurations(this);
            }
        }
    }
}
