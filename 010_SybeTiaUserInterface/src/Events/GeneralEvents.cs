using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Models;
using System.Windows.Controls;
using System.Windows;
using SybeTia.CCLib;
using Microsoft.Win32;

namespace SybeTia.UserInterface.Events
{



    public static class GeneralEvents
    {


        /// <summary>
        /// Handles only a string URL, a WebPost or an OPEN_SUPPORT action; any other data opens
        /// nothing.
        /// </summary>
        public static void OpenProcessUrlOrPathEvent(object sender, EventArgs e)
        {

            // Access the control that raised the event
            if (sender is Control control)
            {
                // Access the tag data from the Tag property of the control
                if (control.Tag is MCUIControlTag tag)
                {
                    if (tag.Data is string url)
                    {

                        CGenerals.openProcessUrlOrPath(url);
                    }
                    else if (tag.Data is SybeTia.CLib.Models.WebPost webpost)
                    {
                        CGenerals.openProcessUrlOrPath(webpost.URL);
                    }
                    else if (tag.ActionType == CCLib.Const.EventActionType_e.Support_Issue_OpenRemoteAccess)
                    {
                        // Support opens the configured file path, whatever the tag's data holds.
                        url = SybeTia.CCLib.Storage.StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH;
                        CGenerals.openProcessUrlOrPath(url);
                    }
                }
            }
        }

        public static void OpenAppInnerViewWindow(object sender, EventArgs e)
        {

            // Access the control that raised the event
            if (sender is Control control)
            {
                // Access the tag data from the Tag property of the control
                if (control.Tag is MCUIControlTag tag)
                {
                    // Launches the external "AppInnerView" app with the URL as its only argument;
                    // tags without a string do nothing.
                    if (tag.Data is string url)
                    {
                        ExeManager.ExecuteAppByName("AppInnerView", [url]);
                    }
                }
            }
        }
    }
}
