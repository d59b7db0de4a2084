using Microsoft.VisualBasic;
using SolidWorks.Interop.sldworks;
using System.Runtime.InteropServices;

namespace SybeTia.CCLib.Services
{
    /// <summary>
    /// Gives the stand-alone app its CAD session: the running application, else a new one, by its
    /// ProgId.
    /// </summary>
    public class SWCreator
    {
        public const string ProgId = "SldWorks.Application";

        public SldWorks? SWInstance { get; private set; }

        public SldWorks? GetOrCreateSWInstance()
        {
            try
            {
                // Without COM (Mono) there is no running object to attach to, and this throws.
                SWInstance = (SldWorks)Marshal.GetActiveObject(ProgId);
            }
            catch (Exception)
            {
                SWInstance = Interaction.CreateObject(ProgId) as SldWorks;
            }
            return SWInstance;
        }
    }
}
