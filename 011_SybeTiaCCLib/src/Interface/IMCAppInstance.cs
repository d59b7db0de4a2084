/*
 * Exposes a host instance's client, user interface and inner view, plus the SOLIDWORKS application
 * object, its version and the type of the currently opened document.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models.solidworksapi;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;

namespace SybeTia.CCLib.Interface
{
    public interface IMCAppInstance
    {
        public IMCClient CLIENT { get; }
        public IMCUserInterface USERINTERFACE { get; }
        public IMCAppInnerView APPINNERVIEW { get; }
        public SWVersion SWVersion { get;  }
        public SldWorks SWInstance { get;  }
        public swDocumentTypes_e SWOpenedDocType { get; }
    }
}
