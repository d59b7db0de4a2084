// Stand-in for the CAD system's add-in interop (SolidWorks.Interop.swpublished, SolidWorksTools) and for
// the members of its application, documents and views that an add-in and the stand-alone app call: the
// add-in's registration, the task pane, the lists of documents and views, and the notify events, which
// this stand-in raises where it opens, creates, activates and closes documents. Not the CAD system.
using System.Runtime.InteropServices;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.swpublished
{
    /// <summary>What the application calls on an add-in when it loads and unloads it.</summary>
    public interface ISwAddin
    {
        bool ConnectToSW(object ThisSW, int Cookie);
        bool DisconnectFromSW();
    }

    public interface SwAddin : ISwAddin { }
}

namespace SolidWorksTools
{
    /// <summary>The add-in's title and description, read when it is registered.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class SwAddinAttribute : Attribute
    {
        public string Description { get; set; }
        public string Title { get; set; }
        public bool LoadAtStartup { get; set; }
    }
}

namespace SolidWorks.Interop.sldworks
{
    public interface ISldWorks { }

    public interface IModelView { }

    /// <summary>Made by its ProgId where there is no COM (Visual Basic's CreateObject).</summary>
    [ProgId("SldWorks.Application")]
    public partial class SldWorks : ISldWorks
    {
        private object _activeDoc;
        public event Func<int> ActiveDocChangeNotify, ActiveModelDocChangeNotify, DestroyNotify;
        public event Func<string, int> FileOpenNotify, FileOpenPostNotify;
        public event Func<string, string, int> DocumentLoadNotify2;
        public event Func<object, int, string, int> FileNewNotify2;
        public event Func<string, int, int> FileCloseNotify;
        public List<TaskpaneView> TaskpaneViews { get; } = new List<TaskpaneView>();

        /// <summary>Registers the add-in under its class id, where GetAddInObject finds it.</summary>
        public bool SetAddinCallbackInfo2(int instance, object callbacks, int cookie)
        {
            AddIns[callbacks.GetType().GUID.ToString()] = callbacks;
            return true;
        }

        public TaskpaneView CreateTaskpaneView3(object imageList, string tooltip)
        {
            var view = new TaskpaneView { App = this, ImageList = imageList, Tooltip = tooltip };
            TaskpaneViews.Add(view);
            return view;
        }

        public object GetFirstDocument() => Documents.FirstOrDefault();

        private void OnActiveDocChanged()
        {
            ActiveDocChangeNotify?.Invoke();
            ActiveModelDocChangeNotify?.Invoke();
        }

        internal void NotifyFileOpened(ModelDoc2 doc, string fileName)
        {
            FileOpenNotify?.Invoke(fileName);
            DocumentLoadNotify2?.Invoke(doc.GetTitle(), fileName);
            FileOpenPostNotify?.Invoke(fileName);
        }

        internal void NotifyFileNew(ModelDoc2 doc, string templateName) => FileNewNotify2?.Invoke(doc, doc.GetType(), templateName);

        internal void NotifyFileClosed(ModelDoc2 doc, string fileName)
        {
            doc.Destroy();
            FileCloseNotify?.Invoke(fileName, 0);
        }
    }

    /// <summary>A pane of the task pane showing a window of the add-in.</summary>
    public partial class TaskpaneView
    {
        internal SldWorks App { get; set; }
        public object ImageList { get; internal set; }
        public string Tooltip { get; internal set; }
        public long WindowHandle { get; private set; }

        public bool DisplayWindowFromHandlex64(long handle) { WindowHandle = handle; return true; }

        public bool DeleteView() => App.TaskpaneViews.Remove(this);
    }

    public partial class ModelDoc2
    {
        private List<ModelView> _modelViews;
        /// <summary>The document's windows: one while it is open.</summary>
        public List<ModelView> ModelViews => _modelViews ??= new List<ModelView> { new ModelView(this) };
        public event Func<int, int> DestroyNotify2;

        /// <summary>The next open document of the application.</summary>
        public object GetNext() => App?.Documents.SkipWhile(d => d != this).Skip(1).FirstOrDefault();

        public object GetFirstModelView() => ModelViews.FirstOrDefault();

        /// <summary>Closing: the views, then the document, tell their handlers (0: destroyed).</summary>
        internal void Destroy()
        {
            foreach (var view in ModelViews.ToList()) view.Destroy();
            DestroyNotify2?.Invoke(0);
        }
    }

    public partial class AssemblyDoc
    {
        public event Func<object, string, short, short, int> ComponentStateChangeNotify2;
    }

    public partial class ModelView : IModelView
    {
        private readonly ModelDoc2 _document;
        internal ModelView(ModelDoc2 document) { _document = document; }
        public event Func<int, int> DestroyNotify2, RepaintNotify;

        public object GetNext() => _document.ModelViews.SkipWhile(v => v != this).Skip(1).FirstOrDefault();

        internal void Destroy() => DestroyNotify2?.Invoke(0);

        internal void Repaint() => RepaintNotify?.Invoke(0);
    }
}
