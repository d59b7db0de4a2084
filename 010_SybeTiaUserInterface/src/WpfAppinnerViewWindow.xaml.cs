/*
 * Window that either shows arbitrary content inside its AppContent area with AppUserControl
 * hidden, or replaces its entire content with a given UserControl.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface
{
    /// <summary>
    /// Interaction logic for WpfAppinnerViewWindow.xaml
    /// </summary>
    [ComVisible(true)]
    [Guid("2495CFC9-C69F-4B11-B351-B143C0B58482")]
    public partial class WpfAppInnerViewWindow : Window
    {
        public WpfAppInnerViewWindow(object Content)
        {
            InitializeComponent();
            AppUserControl.Visibility = Visibility.Hidden;
            AppContent.Content = Content;
        }

        /// <summary>
        /// A UserControl argument binds to this more specific overload, which discards the XAML
        /// layout rather than filling AppContent.
        /// </summary>
        public WpfAppInnerViewWindow(UserControl UserControl)
        {
            InitializeComponent();
            this.Content = UserControl;
        }
    }
}
