/*
 * A COM-registered SolidWorks add-in that shows the SybeTia user interface in a task pane and
 * reports the active document type to it. COM registration writes the add-in and startup keys. The
 * constructor ensures a startup key exists, hooks assembly resolution, creates the client, the
 * inner view manager and the WPF interface, and then publishes itself through
 * MCContext.APPINSTANCE. ConnectToSW stores the application, starts the asynchronous task-pane
 * load and attaches application and per-document handlers, which live in openDocs. Document events
 * end in DocWillChange and OnDocChange, which push the active document type to the user interface.
 * DisconnectFromSW reverses this work and clears the application reference.
 */
using System;
using System.IO;
using System.Collections;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Linq;
using System.Windows.Forms;

using Microsoft.Win32;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
using SolidWorksTools;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib;
using System.Threading.Tasks;
using SybeTia.Client;
using System.Windows.Automation;
using System.Windows.Automation.Provider;
using SolidWorks.Interop.swpublished;
using System.Windows;
using SybeTia.Addin;
using SybeTia.UserInterface;
using System.Windows.Forms.Integration;
using SybeTia.CCLib.Models.solidworksapi;
using ElementHost = System.Windows.Forms.Integration.ElementHost;
using SybeTia.CCLib.Models;
using SybeTia.AppInnerView.Lib;
using SybeTia.CLib;
using SybeTia.CLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.Addin.Helpers;
using SybeTia.Addin.Views;
using SybeTia.UserInterface.Helpers;

namespace SybeTia.Addin
{
    /// <summary>
    /// Summary description for SybeTia.Addin.
    /// </summary>
    [Guid("811BFDD3-8D8A-4E11-9F19-63C544B66D96")]
    [ComVisible(true)]
    [SwAddin(
        Description = "Addin By VALRITOR.COM",
        Title = "SybeTia",
        LoadAtStartup = true
        )]
    public partial class MCAddin : SwAddin, ISwAddin, IMCAppInstance
    {
        #region Constructor

        public const bool DefaultLoadAtStartup = true;
        public const string appDescription = "Addin By VALRITOR.COM";
        public readonly string Title;
        public readonly string ToolTip;
        public readonly string TaskpaneTitle;


        #endregion Constructor

        #region SolidWorks Registration

        #region COM Register Functions

        /// <summary>
        /// Called during COM registration with the type being registered. It reads Title and
        /// Description from the SwAddin attribute on MCAddin. If the attribute is missing, SWattr
        /// stays null, and the first use of SWattr.Description throws the NullReferenceException
        /// caught below.
        /// </summary>
        [ComRegisterFunction]
        public static void RegisterFunction(Type t)
        {
            try
            {
#region Get Custom Attribute: SwAddinAttribute
                SwAddinAttribute SWattr = null;

                System.Attribute[] attrList = System.Attribute.GetCustomAttributes(typeof(MCAddin), false);
                foreach (System.Attribute attr in attrList)
                {
                    if (attr is SwAddinAttribute)
                    {
                        SWattr = attr as SwAddinAttribute;
                        break;
                    }
                }

#endregion
                
                Microsoft.Win32.RegistryKey hklm = Microsoft.Win32.Registry.LocalMachine;
                Microsoft.Win32.RegistryKey hkcu = Microsoft.Win32.Registry.CurrentUser;

                // The key name is the registered type's GUID in braces, and the same relative path
                // is used under both HKLM and HKCU.
                string keyname = "SOFTWARE\\SolidWorks\\Addins\\{" + t.GUID.ToString() + "}";
                Microsoft.Win32.RegistryKey addinkey = hklm.CreateSubKey(keyname);
                Microsoft.Win32.RegistryKey addinkeyUsers = hkcu.CreateSubKey(keyname);

                // set the AddInsStartup flag
                RegistryKey addInsStartupKey = hkcu.CreateSubKey("SOFTWARE\\SolidWorks\\AddInsStartup\\{" + t.GUID.ToString() + "}");
                // A null name writes the key's default value; here, and in the lines below, that
                // value is 1.
                addInsStartupKey.SetValue(null, 1);

                // set the addin flags
                addinkey.SetValue(null, 1);
                addinkeyUsers.SetValue(null, 1);

                // set the default title & description to that which is specified 
                addinkey.SetValue("Description", SWattr.Description);
                addinkeyUsers.SetValue("Description", SWattr.Description);
                addinkey.SetValue("Title", SWattr.Title);
                addinkeyUsers.SetValue("Title", SWattr.Title);

                CGenerals.CopyAppIcons();

                // set the icon that is displayed within the SolidWorks Add-in Manager
                RegManager.SetAddinRegistryIcons(new[] { addinkey });

                // After the icons are set, these three RegManager properties are set to empty
                // strings.
                RegManager.SetPropValue(MCRegKey_e.AddinTitle, "");
                RegManager.SetPropValue(MCRegKey_e.AddinDescription, "");
                RegManager.SetPropValue(MCRegKey_e.StartAtStartup, "");
            }
            catch (NullReferenceException nl)
            {
                Console.WriteLine("There was a problem registering this dll: SWattr is null. \n\"" + nl.Message + "\"");
                System.Windows.Forms.MessageBox.Show("There was a problem registering this dll: SWattr is null.\n\"" + nl.Message + "\"");
            }

            catch (Exception e)
            {
                Console.WriteLine(e.Message);

                System.Windows.Forms.MessageBox.Show("There was a problem registering the function: \n\"" + e.Message + "\"");
            }
        }

        /// <summary>
        /// Deletes the HKLM add-in key and the HKCU startup key. Passing false means a key that is
        /// already gone does not throw.
        /// </summary>
        [ComUnregisterFunction]
        public static void UnregisterFunction(Type t)
        {
            try
            {
                Microsoft.Win32.RegistryKey hklm = Microsoft.Win32.Registry.LocalMachine;
                Microsoft.Win32.RegistryKey hkcu = Microsoft.Win32.Registry.CurrentUser;

                hklm.DeleteSubKeyTree("SOFTWARE\\SolidWorks\\Addins\\{" + t.GUID.ToString() + "}", false);
                hkcu.DeleteSubKeyTree("SOFTWARE\\SolidWorks\\AddInsStartup\\{" + t.GUID.ToString() + "}", false);
                RegManager.SetPropValue(MCRegKey_e.AddinTitle, "");
                RegManager.SetPropValue(MCRegKey_e.AddinDescription, "");
            }
            catch (NullReferenceException nl)
            {
                Console.WriteLine("There was a problem unregistering this dll: " + nl.Message);
                System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: \n\"" + nl.Message + "\"");
            }
            catch (Exception e)
            {
                Console.WriteLine("There was a problem unregistering this dll: " + e.Message);
                System.Windows.Forms.MessageBox.Show("There was a problem unregistering this dll: \n\"" + e.Message + "\"");
            }
        }

        #endregion

        #endregion

        #region Class Members

        #region Constants
        public const int mainCmdGroupID = 5;
        public const int mainItemID1 = 0;
        public const int mainItemID2 = 1;
        public const int mainItemID3 = 2;

        // Tag IDs for all flyout and row fly icons
        public const int flyoutGroupID = 91;
        public const int exportflyoutGroupID = 93;
        #endregion

        #region Private Members

        /// <summary>
        /// Replaced by the cookie that SolidWorks passes to ConnectToSW.
        /// </summary>
        private int addinID = 99;
        /// <summary>
        /// Maps each ModelDoc2 to its DocumentEventHandler. AttachModelDocEventHandler fills it,
        /// and DetachModelEventHandler removes a document when its destroy event fires.
        /// </summary>
        private Hashtable openDocs = new Hashtable();

        private TaskpaneView mSybeTiaView;
        private TaskpaneView mSybeTiaWebView;
        private MCClient _Client;
        // Held by their non-WPF types, so that this class loads (and registers) where WPF is absent.
        private IMCUserInterface _UserInterface;
        private UCWebView _UCWebView;
        private Control _elementHost;
        private MCAppInnerViewManager _AppInnerview;

        #endregion

        #region UI Methods

        #endregion

        #endregion

        #region Properties

        public Hashtable OpenDocs
        {
            get { return openDocs; }
        }

        public IMCClient CLIENT
        {
            get { return _Client; }
        }

        public IMCUserInterface USERINTERFACE
        {
            get { return _UserInterface; }
        }

        public IMCAppInnerView APPINNERVIEW
        {
            get { return _AppInnerview; }
        }

        /// <summary>
        /// Set in ConnectToSW and cleared in DisconnectFromSW; OnDocChange does nothing while it is
        /// null.
        /// </summary>
        public SldWorks SWInstance { get; private set; }
        public SWVersion SWVersion { get; private set; }
        /// <summary>
        /// Updated only by OnDocChange.
        /// </summary>
        public swDocumentTypes_e SWOpenedDocType { get; private set; }
        #endregion

        #region SolidWorks Add-in Callbacks

        /// <summary>
        /// Runs when SolidWorks creates the COM object, before ConnectToSW. Any exception is shown
        /// in a message box, and fields assigned after the failing step stay null.
        /// </summary>
        public MCAddin()
        {
            try
            {
                Title = $"SybeTia";
                TaskpaneTitle = CGenerals.AppTitle;

                // SWAddin içindeki LoadAtStartup ayarı function register içinde yapılıyor.
                RegistryKey rootKey = Registry.CurrentUser;
                string addinRegistryKeyName = @"Software\SolidWorks\AddInsStartup";

                RegistryKey regKey = rootKey.OpenSubKey(addinRegistryKeyName, true);

                if (regKey == null)
                    regKey = rootKey.CreateSubKey(addinRegistryKeyName);

                // Addins tam yolunu da bu named key üstüne kaydediyor.
                RegistryKey addinStartupKey = regKey.OpenSubKey("SOFTWARE\\SolidWorks\\AddInsStartup\\{811BFDD3-8D8A-4E11-9F19-63C544B66D96}", true);

                if (addinStartupKey == null)
                {
                    // The path is relative to regKey, so the key is created nested under
                    // Software\SolidWorks\AddInsStartup rather than beside the key that
                    // RegisterFunction writes.
                    addinStartupKey = regKey.CreateSubKey("SOFTWARE\\SolidWorks\\AddInsStartup\\{811BFDD3-8D8A-4E11-9F19-63C544B66D96}");

                    // The default value is set to DWORD 1 only when the key is created; an
                    // existing key keeps its value.
                    addinStartupKey.SetValue(null, Convert.ToInt32(true), RegistryValueKind.DWord);
                }

                AppDomain.CurrentDomain.AssemblyResolve += CurrentDomain_AssemblyResolve;

                _Client = new MCClient();
                _AppInnerview = new MCAppInnerViewManager();
                _UserInterface = new WpfInterface();


                // Gerekli referansların atanması
                MCContext.APPINSTANCE = this;
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }

        private Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            try
            {
                string assemblyName = new AssemblyName(args.Name).Name;
                string assemblyPath = Path.GetFullPath(Path.Combine(
                    Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location),
                    assemblyName + ".dll"));
                if (File.Exists(assemblyPath))
                {
                    return Assembly.LoadFile(assemblyPath);
                }
            }
            catch (Exception ex)
            {
                // Errors are logged through the client's logger instead of being thrown back into
                // the runtime's resolve call.
                _Client.Logger.RegisterNewLog(new Log()
                {
                    Name = $"MCA-MCERESOLVE",
                    Category = LogCategory_e.Error,
                    Value = ex.ToString()
                });
            }
            return null;
        }

        void CurrentDomain_AssemblyLoad(object sender, AssemblyLoadEventArgs args)
        {
        }


        /// <summary>
        /// The order matters: SWInstance must be stored first because SWVersion, LoadSybeTia and
        /// AttachEventHandlers all read it. The result of SetAddinCallbackInfo2 becomes the return
        /// value, and any exception returns false.
        /// </summary>
        public bool ConnectToSW(object ThisSW, int cookie)
        {
            try
            {
                SWInstance = (SldWorks)ThisSW;
                addinID = cookie;

                SWVersion = new SWVersion(SWInstance);

                bool boolstatus = SWInstance.SetAddinCallbackInfo2(0, this, addinID);

                // LoadSybeTia is async void, so ConnectToSW returns before the client and UI
                // finish connecting.
                LoadSybeTia();

                // Document olaylarına bağlanılması
                AttachEventHandlers();

                return boolstatus;
            }
            catch (Exception e)
            {
                return false;
            }
        }

        /// <summary>
        /// UnloadSybeTia is async void, so it returns at its first await; the task pane is deleted
        /// in a later continuation while this method carries on.
        /// </summary>
        public bool DisconnectFromSW()
        {
            UnloadSybeTia();
            DetachEventHandlers();

            SWInstance = null;
            SWVersion = null;

            // The second collect-and-wait pass frees objects that only became unreachable after
            // the first pass ran their finalizers.
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
            GC.WaitForPendingFinalizers();

            RegManager.MCREGKEY.Dispose();

            return true;
        }

        /// <summary>
        /// The icon set follows the SolidWorks brightness theme preference. The WPF element is
        /// placed in an ElementHost, and the host's window handle is handed to the new task pane.
        /// The client and the UI then connect in that order, and 3000 ms later the initial document
        /// type is pushed to the UI.
        /// </summary>
        private async void LoadSybeTia()
        {
            Assembly thisAssembly = Assembly.GetCallingAssembly();

            string[] iconPaths = CGenerals.GenerateIconPathsAccordingToPreferences(
                (swInterfaceBrightnessTheme_e)SWInstance.GetUserPreferenceIntegerValue(
                    (int)swUserPreferenceIntegerValue_e.swInterfaceBrightnessTheme)
                ).Values.ToArray();

            mSybeTiaView = SWInstance.CreateTaskpaneView3(iconPaths, TaskpaneTitle);

            _elementHost = new ElementHost
            {
                Dock = DockStyle.Fill,
                Child = (UIElement)_UserInterface.GetUIElement()
            };
            mSybeTiaView.DisplayWindowFromHandlex64(_elementHost.Handle.ToInt64());

            await CLIENT.Connect(MCAppInstanceType_e.SldWorksAddin);
            await _UserInterface.Connect();

            DocWillChange(3000);
        }

        /// <summary>
        /// Disconnects the client, cleans up the shared WebView2 resources, and then deletes the
        /// task pane and releases its COM wrapper.
        /// </summary>
        private async void UnloadSybeTia()
        {
            await CLIENT.Disconnect();

            await SharedWebView2Manager.CleanupAllAsync();

            mSybeTiaView.DeleteView();
            Marshal.ReleaseComObject(mSybeTiaView);
            mSybeTiaView = null;
        }

        /// <summary>
        /// Application events are attached first, then a handler is added for every document
        /// already open.
        /// </summary>
        public bool AttachEventHandlers()
        {
            AttachSwEvents();
            AttachEventsToAllDocuments();

            return true;
        }

        /// <summary>
        /// These callbacks refresh the document type immediately, without the delay that
        /// DocWillChange adds.
        /// </summary>
        public int OnDestroy()
        {
            return OnDocChange();
        }

        public int OnFileOpen(string FileName)
        {
            return OnDocChange();
        }

        public int OnFileClose(string FileName, int reason)
        {
            return OnDocChange();
        }

        /// <summary>
        /// Walks the application's document list from GetFirstDocument through GetNext. Documents
        /// already tracked only get ConnectModelViews, so their new views are wrapped. Untracked
        /// documents get a new handler.
        /// </summary>
        public void AttachEventsToAllDocuments()
        {
            ModelDoc2 modDocOpened = SWInstance.GetFirstDocument() as ModelDoc2;
            ModelDoc2 swDoc;

            for (swDoc = (ModelDoc2)modDocOpened; swDoc != null; swDoc = (ModelDoc2)swDoc.GetNext())
            {
                if (openDocs.Contains(swDoc))
                {
                    if (openDocs.Contains(swDoc))
                    { // we've already tapped into this document
                        DocumentEventHandler wrapDocument = (DocumentEventHandler)openDocs[swDoc];
                        wrapDocument?.ConnectModelViews();
                    }
                }
                else
                {
                    AttachModelDocEventHandler(swDoc);
                }
            }
        }

        /// <summary>
        /// Returns false for a null document and for types other than part, assembly and drawing;
        /// an unsupported type is never stored. An already tracked document returns true with no
        /// change. A new handler's events are attached before it enters openDocs.
        /// </summary>
        public bool AttachModelDocEventHandler(ModelDoc2 modDoc)
        {
            /*
             * The function attaches the ModelDocHandler to the ModelDoc2
             */
            if (modDoc == null)
                return false;

            DocumentEventHandler docHandler = null;
            if (!openDocs.Contains(modDoc))
            {
                // This is ModelDoc2.GetType from SolidWorks, which returns the integer document
                // type, not object.GetType.
                switch (modDoc.GetType())
                {
                    case (int)swDocumentTypes_e.swDocPART:
                        {
                            docHandler = new PartEventHandler(modDoc, this);
                            break;
                        }
                    case (int)swDocumentTypes_e.swDocASSEMBLY:
                        {
                            docHandler = new AssemblyEventHandler(modDoc, this);
                            break;
                        }
                    case (int)swDocumentTypes_e.swDocDRAWING:
                        {
                            docHandler = new DrawingEventHandler(modDoc, this);
                            break;
                        }
                    default:
                        {
                            return false;//Unsupported document.
                        }
                }
                docHandler.AttachEventHandlers();
                openDocs.Add(modDoc, docHandler);
            }
            return true;
        }

        /// <summary>
        /// Called by DocumentEventHandler.OnDestroy after that handler has detached itself. It
        /// removes only the table entry and returns true.
        /// </summary>
        public bool DetachModelEventHandler(ModelDoc2 modDoc)
        {
            DocumentEventHandler docHandler = (DocumentEventHandler)openDocs[modDoc];
            openDocs.Remove(modDoc);
            modDoc = null;
            return true;
        }

        /// <summary>
        /// Detaches the application events and then every document handler, using a copy of the
        /// keys. The entries stay in openDocs, and any exception makes the method return false.
        /// </summary>
        public bool DetachEventHandlers()
        {
            DetachSwEvents();

            try
            {
                //Close events for all documents
                Object[] docHandlerArr = new Object[openDocs.Count];
                openDocs.Keys.CopyTo(docHandlerArr, 0);
                foreach (ModelDoc2 key in docHandlerArr)
                {
                    DocumentEventHandler docHandler = (DocumentEventHandler)openDocs[key];
                    docHandler.DetachEventHandlers();
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Callers do not await the returned task, so they return at once and OnDocChange runs
        /// after the delay. For example, OnDocLoad triggers a refresh 500 ms later.
        /// </summary>
        public async Task DocWillChange(int millisecondsDelay = 500) { await Task.Delay(millisecondsDelay); OnDocChange(); }
        /// <summary>
        /// Reads the active document's type through ModelDoc2.GetType, or uses swDocNONE when no
        /// document is active, and always passes the result to the UI. Always returns 0.
        /// </summary>
        public int OnDocChange()
        {

            if (SWInstance != null)
            {
                if (SWInstance.ActiveDoc != null)
                {
                    SWOpenedDocType = (swDocumentTypes_e)((ModelDoc2)SWInstance.ActiveDoc).GetType();
                }
                else
                {
                    SWOpenedDocType = swDocumentTypes_e.swDocNONE;
                }

                USERINTERFACE.OnSolidWorksDocTypeChanged(SWOpenedDocType);
            }

            return 0;
        }

        public int OnDocLoad(string docTitle, string docPath)
        {
            // önceki işlemin bitmesini beklemek için.
            DocWillChange(500);
            return 0;
        }

        /// <summary>
        /// Wraps newly opened documents first, then schedules a 500 ms type refresh.
        /// </summary>
        private int FileOpenPostNotify(string FileName)
        {
            AttachEventsToAllDocuments();

            DocWillChange(500);

            return 0;
        }

        /// <summary>
        /// Same sequence as FileOpenPostNotify: attach handlers to any new document, then refresh
        /// after 500 ms.
        /// </summary>
        public int OnFileNew(object newDoc, int docType, string templateName)
        {
            AttachEventsToAllDocuments();

            DocWillChange(500);

            return 0;
        }

        /// <summary>
        /// Only schedules the delayed refresh; no handlers are attached here.
        /// </summary>
        public int OnModelChange()
        {
            DocWillChange(500);
            return 0;
        }

        #endregion
    }
}
