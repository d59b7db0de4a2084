/*
 * Root object that template codes are resolved from. A path's first segment selects SW for the
 * current SolidWorks context, MC for the starting document, or SYS for date and user values.
 */
using SybeTia.Decoder.Interfaces;
using SybeTia.Decoder.Models;

namespace SybeTia.Decoder
{
    public class MCDInstance_Model
    {
        // Contructors
        public MCDInstance_Model(MCD_SW SWTargetObject,IMCD_SW_Doc InitialOpenedDoc,MCD_SYS AlreadyDefinedSysMc = null)
        {
            SW = SWTargetObject;
            MC = new MCD_MC(InitialOpenedDoc);
            // SYS is never left null: a new MCD_SYS is created when none is passed.
            SYS = AlreadyDefinedSysMc ?? new MCD_SYS();
        }

        public MCDInstance_Model(MCD_SW SWTargetObject, MCD_MC OriginalDefined_MC, MCD_SYS AlreadyDefinedSysMc = null)
        {
            SW = SWTargetObject;
            MC = OriginalDefined_MC;
            SYS = AlreadyDefinedSysMc ?? new MCD_SYS();
        }

        public MCD_SW SW
        {
            get; private set;
        }
        public MCD_MC MC
        {
            get; private set;
        }
        public MCD_SYS SYS
        {
            get; private set;
        }
    }
}
