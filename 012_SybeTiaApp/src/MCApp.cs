/*
 * When the window loads, it builds a client around a SolidWorks creator and hosts the user
 * interface in its AppContent area. Load runs in a fixed order. It creates the client and inner
 * view manager and then loads options. Only after that does it read the SolidWorks instance and
 * version from the creator. Last, it wraps AppContent in a WpfInterface and loads the client with
 * it.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Models.solidworksapi;
using SybeTia.CCLib.Services;
using SybeTia.AppInnerView.Lib;
using SybeTia.Client;
using SybeTia.UserInterface;
using SolidWorks.Interop.sldworks;
using SolidWorks.Interop.swconst;
using System;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.App
{
    /// <summary>
    /// Interaction logic for MCApp.xaml
    /// </summary>
    public partial class MCApp : Window, IMCAppInstance
    {
        private MCClient mcClient;
        private WpfInterface mcUi;

        public MCApp()
        {
            InitializeComponent();
            this.Title = CGenerals.AppTitle;
            // Registers this window as the shared app instance during construction, before Load
            // runs.
            MCContext.APPINSTANCE = this;
        }


        public IMCClient CLIENT { get; private set; }

        public IMCUserInterface USERINTERFACE { get; private set; }

        public object ExtraData { get; set; }

        public IMCAppInnerView APPINNERVIEW { get; private set; }

        public SldWorks SWInstance { get; private set; }

        public SWVersion SWVersion { get; private set; }

        public swDocumentTypes_e SWOpenedDocType { get; private set; }

        /// <summary>
        /// Because this event handler is async void, any exception thrown by Load cannot be caught
        /// by a caller.
        /// </summary>
        private async void Window_Loaded(object sender, RoutedEventArgs e)
        {
            await Load();
        }

        public async Task Load()
        {
            var swCreator = new SWCreator();

            CLIENT = mcClient = new MCClient(swCreator);
            APPINNERVIEW = new MCAppInnerViewManager();
            // Continuing on the captured UI context matters because later steps create the WPF
            // interface over AppContent; the returned option result is discarded.
            _ = await mcClient.LoadOption().ConfigureAwait(true);
            SWInstance = swCreator.SWInstance;
            // When no SolidWorks instance exists, SWVersion stays null instead of being built.
            SWVersion = SWInstance == null ? null : new SWVersion(SWInstance);
            mcUi = new WpfInterface(AppContent);
            // Publish the interface before the client loads, so anything reading
            // MCContext.APPINSTANCE.USERINTERFACE during mcClient.Load sees it.
            USERINTERFACE = mcUi;

            await mcClient.Load(mcUi).ConfigureAwait(true);
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {

        }
    }
}
