/*
 * Contract for the UI host: a dispatcher, a settable flag for SOLIDWORKS events, a loaded flag and
 * the controllers manager. It has async Connect, OnFinishLoading and IntializeViews steps, and
 * handlers for resize and main-section clicks. It also reports document type changes, sets a
 * connection status message and hands back the root UI element as object.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib.Const;
using SolidWorks.Interop.swconst;
using System;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUserInterface
    {
        public IMCDispatcher Dispatcher { get; }
        public bool SOLIDWORKS_EVENTS_STATUS_ENABLED { get; set; }
        public bool IsCompleteLoaded { get; }
        public void OnResize_Event(object sender, EventArgs e);
        public IMCUI_ControllersManager CONTROLLERS_MANAGER { get; }
        public Task Connect();
        public Task OnFinishLoading();
        public Task IntializeViews();
        /// <summary>
        /// NewDocType is nullable and defaults to null when the caller gives no type.
        /// </summary>
        public Task OnSolidWorksDocTypeChanged(swDocumentTypes_e? NewDocType = null);
        public void OnMainSectionContentChange_Click_Event(object? sender, EventArgs e);
        public object GetUIElement();
        public void UpdateConnectionStatusMessage(string message);
    }
}
