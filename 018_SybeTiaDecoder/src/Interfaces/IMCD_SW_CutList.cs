/*
 * Exposes a cut-list folder to template paths. NAME and PROP can be resolved. ITEM_NUMBER and the
 * raw Feature carry MCDIgnoreProperty, so a path that reaches them resolves to an empty string.
 */
using SybeTia.Decoder.Attributes;
using SybeTia.Decoder.Models.SW;
using SolidWorks.Interop.sldworks;
using System;
using System.Text;

namespace SybeTia.Decoder.Interfaces
{
    public interface IMCD_SW_CutList :IMCD_SW_DocWithPartParent, IMCD_SW_CompWithQuantities
    {
        public string NAME
        {
            get
            {
                return this.SwFeature?.Name ?? string.Empty;
            }
        }
        [Attributes.MCDIgnoreProperty]
        public int ITEM_NUMBER { get; }
        /// <summary>
        /// The Property Accesor
        /// </summary>
        public MCD_SW_CutList_Properties PROP { get
            {
                // A fresh accessor is built on each read, holding only a reference back to this
                // cut list.
                return new MCD_SW_CutList_Properties(this);
            } }
        /// <summary>
        /// Accessing Feature Object
        /// <br/>(MCD_SW_CutList)<b>.SwFeature</b>
        /// </summary>
        [Attributes.MCDIgnoreProperty]
        Feature SwFeature { get; set; }
    }
}
