/*
 * Wraps a drawing Sheet and its parent drawing for template paths. A null sheet fails at
 * construction, while a null parent is accepted.
 */
using SybeTia.CCLib.Const;
using SybeTia.Decoder.Attributes;
using SybeTia.Decoder.Interfaces;
using SolidWorks.Interop.sldworks;
using System;
using System.Text;

namespace SybeTia.Decoder.Models.SW
{
    [MCDExtendedClass(MCDAllowedSWObjectInstanceBlock_e.Sheet)]
    public class MCD_SW_Sheet: IMCD_SW_Sheet
    {
        [Attributes.MCDIgnoreProperty]
        public Sheet SwSheet { get; set; }
        public IMCD_SW_Drawing PARENTDOC { get; set; }

        public MCD_SW_Sheet(IMCD_SW_Drawing ParentDoc,Sheet swSheet)
        {
            SwSheet = swSheet ?? throw new ArgumentNullException(nameof(swSheet), "Sheet cannot be null");
            PARENTDOC = ParentDoc;
        }
    }
}
