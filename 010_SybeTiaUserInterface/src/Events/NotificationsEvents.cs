/*
 * Turns a click on a notification's close control into a request that deletes that notification,
 * identified by the tag's ParentIdentifier, from the Notifications section.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;
using System.Windows;

namespace SybeTia.UserInterface.Events
{
    public static class NotificationsEvents
    {
        #region Events

        public static void OnCloseNotification(object sender, EventArgs e)
        {
            if (sender is FrameworkElement selectedElement)
            {
                if (selectedElement.Tag is MCUIControlTag tag)
                {
                    // Only elements tagged ContainerItemRefresh send the request; any other sender
                    // or tag is ignored.
                    if (tag.ActionType == EventActionType_e.ContainerItemRefresh)
                    {
                        _ = UIRoute.MainInstance.Request(new MCUserInterfaceRequest()
                        {
                            Type = MCUserInterfaceRequestType_e.RefreshSection,
                            Body = new MCUISectionsRequest()
                            {
                                Action = CCLib.Const.UpdateRequestAction_e.Delete,
                                TargetSection = CLib.Const.Sections_e.Notifications,
                                Data = tag.ParentIdentifier
                            }
                        });
                    }
                }
            }
        }

        #endregion
    }
}
