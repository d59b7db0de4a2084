/*
 * Carries the current SolidWorks context for paths under SW. The document, sheet and cut list may
 * each be null, and a path through a null one resolves to an empty string.
 */
using SybeTia.CCLib.Models.solidworksapi;
using SybeTia.Decoder.Interfaces;
using System;
using System.Text;

namespace SybeTia.Decoder.Models
{
    public class MCD_SW : IMCD_SW
    {
        public MCD_SW(SWVersion Version,IMCD_SW_Doc doc = null, IMCD_SW_Sheet sheet = null,IMCD_SW_CutList cutList = null)
        {
            DOC = doc;
            SHEET = sheet;
            CUTLIST = cutList;
            VERSION = Version;
        }

        public IMCD_SW_Doc DOC { get; set; }
        public IMCD_SW_CutList CUTLIST { get; set; }
        public IMCD_SW_Sheet SHEET { get; set; }

        public SWVersion VERSION { get; set; }
    }
}
