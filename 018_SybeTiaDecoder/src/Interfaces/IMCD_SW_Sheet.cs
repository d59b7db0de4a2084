/*
 * Exposes a drawing sheet to template paths. NAME reads the sheet name, PROP reads custom
 * properties of the model shown in the sheet's property view, and PARENTDOC leads back to the
 * drawing.
 */
using SybeTia.Decoder.Models.SW;
using SolidWorks.Interop.sldworks;
using System.Text;

namespace SybeTia.Decoder.Interfaces
{
    public interface IMCD_SW_Sheet
    {
        public string NAME
        {
            get
            {
                return this.SwSheet.GetName();
            }
        }
        /// <summary>
        /// Automatically Grabs The Needed Modeldoc2 Target For Reading Properites
        /// </summary>
        public MCD_SW_Sheet_Properties PROP
        {
            get
            {
                return new MCD_SW_Sheet_Properties(this);
            }
        }
        [Attributes.MCDIgnoreProperty]
        public Sheet SwSheet { get; set; }
        IMCD_SW_Drawing PARENTDOC { get; set; }

    }
}
