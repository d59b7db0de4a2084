/*
 * Holds the document the decoding started from, fixed at construction.
 */
using SybeTia.Decoder.Interfaces;

namespace SybeTia.Decoder.Models
{
    public class MCD_MC
    {
        public IMCD_SW_Doc INITIALDOC { get; private set; }
        public MCD_MC(IMCD_SW_Doc startedDoc)
        {
            INITIALDOC = startedDoc;
        }
    }
}
