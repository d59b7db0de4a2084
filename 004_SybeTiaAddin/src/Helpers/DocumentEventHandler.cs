/*
 * Keeps the add-in informed about each open SolidWorks document and its model views. The base
 * class holds the document, the add-in and the application, plus a table that maps each ModelView
 * to a DocView wrapper. The part, assembly and drawing subclasses cast the document to its own
 * type and subscribe to its destroy event, and then connect the document's views. When a document
 * is destroyed, its handlers and view wrappers are detached and the add-in drops it from OpenDocs.
 * In an assembly, a component that becomes resolved has its model attached through the add-in,
 * unless that model is already tracked.
 */
using SybeTia;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace SybeTia.Addin.Helpers
{
    /// <summary>
    /// Summary description for DocumentEventHandler.
    /// </summary>
    /// 

    #region General document handler

    [Guid("DC83E5E1-F4CF-4832-BF48-BA0C46A6BA6E")]
    public class DocumentEventHandler
    {
        #region Private Members

        /// <summary>
        /// Read from the add-in's SWInstance in the constructor, so handlers must be built after
        /// ConnectToSW has set it, as MCAddin does.
        /// </summary>
        protected ISldWorks iSwApp;
        protected ModelDoc2 document;
        protected MCAddin userAddin;

        /// <summary>
        /// Keys are ModelView objects and values are their DocView wrappers. ConnectModelViews adds
        /// entries, and DisconnectModelViews or DetachModelViewEventHandler removes them.
        /// </summary>
        protected Hashtable openModelViews = new Hashtable();

        #endregion

        #region Constructor, Destructor, & Support Methods

        /// <summary>
        /// The subclasses cast the stored document to their own type, so the document's type must
        /// match the subclass chosen here; MCAddin picks the subclass by the SolidWorks document
        /// type.
        /// </summary>
        public DocumentEventHandler(ModelDoc2 modDoc, MCAddin addin)
        {
            document = (ModelDoc2)modDoc;
            userAddin = addin;
            iSwApp = (ISldWorks)userAddin.SWInstance;
        }

        #endregion
        #region Event Declarations

        /// <summary>
        /// The base versions subscribe to nothing and return true. Each subclass overrides both
        /// methods, and MCAddin calls AttachEventHandlers right after constructing a handler.
        /// </summary>
        public virtual bool AttachEventHandlers() { return true; }
        public virtual bool DetachEventHandlers() { return true; }

        /// <summary>
        /// Has no effect and returns 0; the subclasses subscribe the one-argument overload below to
        /// DestroyNotify2.
        /// </summary>
        public int OnDestroy()
        {
            return 0;
        }

        public int OnDestroy(int DestroyType)
        {
            // A closed document's handlers are detached and it stops being tracked.
            DetachEventHandlers();
            // Runs after the detach so the document leaves OpenDocs with no live subscriptions. A
            // later AttachEventsToAllDocuments that meets the same document then builds a fresh
            // handler.
            userAddin.DetachModelEventHandler(document);
            return 0;
        }

        public int OnNewSelection()
        {
            return 0;
        }


        #endregion

        #region Event Handlers

        #endregion

        #region Event Connections

        /// <summary>
        /// Follows the view chain from GetFirstModelView through GetNext until null. Views already
        /// in the table are skipped, so repeated calls from MCAddin.AttachEventsToAllDocuments wrap
        /// only new views and never subscribe twice. The method always returns true.
        /// </summary>
        public bool ConnectModelViews()
        {
            //Connect model views
            ModelView mView;
            for (mView = (ModelView)document.GetFirstModelView(); mView != null; mView = (ModelView)mView.GetNext())
            {
                if (!openModelViews.Contains(mView))
                {
                    DocView newDocView = new DocView(userAddin, (IModelView)mView, this);
                    newDocView.AttachEventHandlers();
                    // The view is stored only after its wrapper's events are attached.
                    openModelViews.Add(mView, newDocView);
                }
            }
            return true;
        }

        /// <summary>
        /// Returns false only when no views are tracked; otherwise it detaches every wrapper,
        /// empties the table and returns true.
        /// </summary>
        public bool DisconnectModelViews()
        {
            int mcount = openModelViews.Count;
            if (mcount == 0)
                return false;//No views to disconnect.
            // The keys are copied first because removing entries while enumerating Hashtable.Keys
            // directly would throw InvalidOperationException.
            Object[] mArr = new Object[mcount];
            openModelViews.Keys.CopyTo(mArr, 0);

            //Close events for all views
            foreach (ModelView key in mArr)
            {
                DocView wrapModelView = (DocView)openModelViews[key];
                wrapModelView.DetachEventHandlers();
                openModelViews.Remove(key);
            }
            return true;
        }

        /// <summary>
        /// Removes the view's entry if present and returns true either way.
        /// </summary>
        public bool DetachModelViewEventHandler(ModelView mView)
        {
            if (openModelViews.Contains(mView))
            {
                DocView wrapModelView = (DocView)openModelViews[mView];
                openModelViews.Remove(mView);
                mView = null;
            }
            return true;
        }
        #endregion
    }
    #endregion

    [Guid("37FE39AD-30DB-4C26-BCD2-06B6C7A71F43")]
    public class PartEventHandler : DocumentEventHandler
    {
        private PartDoc doc;
        /// <summary>
        /// The cast to PartDoc throws InvalidCastException if the document is not a part.
        /// </summary>
        public PartEventHandler(ModelDoc2 modDoc, MCAddin addin)
            : base(modDoc, addin)
        {
            doc = (PartDoc)document;
        }

        /// <summary>
        /// Subscribes to destroy and then wraps the current views; DetachEventHandlers below undoes
        /// both steps in the same order.
        /// </summary>
        public override bool AttachEventHandlers()
        {
            doc.DestroyNotify2 += OnDestroy;
            ConnectModelViews();
            return true;
        }

        public override bool DetachEventHandlers()
        {
            doc.DestroyNotify2 -= OnDestroy;
            DisconnectModelViews();
            return true;
        }
    }
    [Guid("4DA019F5-16D1-43F8-8F18-1713DB9F2CBC")]
    public class AssemblyEventHandler : DocumentEventHandler
    {
        private AssemblyDoc doc;

        public AssemblyEventHandler(ModelDoc2 modDoc, MCAddin addin)
            : base(modDoc, addin)
        {
            doc = (AssemblyDoc)document;
        }

        /// <summary>
        /// Same as the part handler, with one addition: component state changes go to
        /// ComponentStateChangeNotify2.
        /// </summary>
        public override bool AttachEventHandlers()
        {
            doc.DestroyNotify2 += OnDestroy;
            doc.ComponentStateChangeNotify2 += ComponentStateChangeNotify2;
            ConnectModelViews();
            return true;
        }

        public override bool DetachEventHandlers()
        {
            doc.DestroyNotify2 -= OnDestroy;
            doc.ComponentStateChangeNotify2 -= ComponentStateChangeNotify2;
            DisconnectModelViews();
            return true;
        }

        /// <summary>
        /// Handles only the Resolved and FullyResolved states. In both, the component's model is
        /// passed to the add-in's AttachModelDocEventHandler if OpenDocs does not already hold it.
        /// Every other state is ignored, and the method always returns 0.
        /// </summary>
        protected int ComponentStateChange(object componentModel, short newCompState)
        {
            ModelDoc2 cmenModel = (ModelDoc2)componentModel;
            switch ((swComponentSuppressionState_e)newCompState)
            {
                case swComponentSuppressionState_e.swComponentFullyResolved:
                    if ((cmenModel != null) & !userAddin.OpenDocs.Contains(cmenModel))
                    {
                        userAddin.AttachModelDocEventHandler((ModelDoc2)cmenModel);
                    }
                    break;
                case swComponentSuppressionState_e.swComponentResolved:
                    if ((cmenModel != null) & !userAddin.OpenDocs.Contains(cmenModel))
                    {
                        userAddin.AttachModelDocEventHandler((ModelDoc2)cmenModel);
                    }
                    break;
                default:
                    //no implementation
                    break;
            }
            return 0;
        }

        /// <summary>
        /// Treats the change as a move to Resolved, so an untracked model gets a handler.
        /// </summary>
        protected int ComponentStateChange(object componentModel)
        {
            ComponentStateChange(componentModel, (short)swComponentSuppressionState_e.swComponentResolved);
            return 0;
        }
        /// <summary>
        /// Ignores the component name and the old state, and passes only the new state on.
        /// </summary>
        public int ComponentStateChangeNotify2(object componentModel, string CompName, short oldCompState, short newCompState)
        {
            return ComponentStateChange(componentModel, newCompState);
        }

        private int ComponentStateChangeNotify(object componentModel, short oldCompState, short newCompState)
        {
            return ComponentStateChange(componentModel, newCompState);
        }
    }

    [Guid("E8755BB2-6CC1-42B7-A83B-237C185A877E")]
    public class DrawingEventHandler : DocumentEventHandler
    {
        private DrawingDoc doc;
        /// <summary>
        /// The cast to DrawingDoc throws InvalidCastException if the document is not a drawing.
        /// </summary>
        public DrawingEventHandler(ModelDoc2 modDoc, MCAddin addin)
            : base(modDoc, addin)
        {
            doc = (DrawingDoc)document;
        }

        public override bool AttachEventHandlers()
        {
            doc.DestroyNotify2 += OnDestroy;
            ConnectModelViews();
            return true;
        }

        public override bool DetachEventHandlers()
        {
            doc.DestroyNotify2 -= OnDestroy;
            DisconnectModelViews();
            return true;
        }
    }


    #region Document View handler

    /// <summary>
    /// Wraps one model view for its parent document handler and listens for the view's destroy and
    /// repaint events.
    /// </summary>
    [Guid("D9D877D6-940E-4C2D-BDEE-080B06D463AB")]
    public class DocView
    {
        #region Private Members

        private ISldWorks iSwApp;
        private MCAddin userAddin;
        private ModelView mView;
        private DocumentEventHandler parent;

        #endregion

        #region Constructor
        public DocView(MCAddin addin, IModelView mv, DocumentEventHandler doc)
        {
            userAddin = addin;
            mView = (ModelView)mv;
            iSwApp = (ISldWorks)userAddin.SWInstance;
            parent = doc;
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// Detach removes the same two handlers, so the two calls must be paired for each wrapper.
        /// </summary>
        public bool AttachEventHandlers()
        {
            mView.DestroyNotify2 += OnDestroy;
            mView.RepaintNotify += OnRepaint;
            return true;
        }

        public bool DetachEventHandlers()
        {
            mView.DestroyNotify2 -= OnDestroy;
            mView.RepaintNotify -= OnRepaint;
            return true;
        }

        #endregion

        #region Event Handler Declarations

        /// <summary>
        /// Starts the add-in's 500 ms delayed document-type refresh without awaiting it, so the
        /// active-document type is read after the view has gone. Returns 0 for every destroyType.
        /// </summary>
        public int OnDestroy(int destroyType)
        {
            userAddin.DocWillChange(500);
            switch (destroyType)
            {
                case 0: //swDestroyNotifyDestroy
                    return 0;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Repaints are acknowledged with 0 and cause no other action.
        /// </summary>
        public int OnRepaint(int repaintType)
        {
            return 0;
        }

        #endregion
    }

    #endregion
}
