namespace SybeTia.Addin
{
    public partial class MCAddin
    {
        /// <summary>
        /// Opening, creating, closing and activating a document, a change of the active model and
        /// the application's end all lead to OnDocChange, which tells the interface the document type.
        /// </summary>
        public bool AttachSwEvents()
        {
            SWInstance.ActiveDocChangeNotify += OnDocChange;
            SWInstance.ActiveModelDocChangeNotify += OnModelChange;
            SWInstance.FileOpenNotify += OnFileOpen;
            SWInstance.FileOpenPostNotify += FileOpenPostNotify;
            SWInstance.DocumentLoadNotify2 += OnDocLoad;
            SWInstance.FileNewNotify2 += OnFileNew;
            SWInstance.FileCloseNotify += OnFileClose;
            SWInstance.DestroyNotify += OnDestroy;
            return true;
        }

        public bool DetachSwEvents()
        {
            SWInstance.ActiveDocChangeNotify -= OnDocChange;
            SWInstance.ActiveModelDocChangeNotify -= OnModelChange;
            SWInstance.FileOpenNotify -= OnFileOpen;
            SWInstance.FileOpenPostNotify -= FileOpenPostNotify;
            SWInstance.DocumentLoadNotify2 -= OnDocLoad;
            SWInstance.FileNewNotify2 -= OnFileNew;
            SWInstance.FileCloseNotify -= OnFileClose;
            SWInstance.DestroyNotify -= OnDestroy;
            return true;
        }
    }
}
