/*
 * Shows incoming notifications as Windows notifications, once per Id, and tells the client side
 * which ones were shown. Load reads the notification list from the client bridge and passes each
 * unread entry to AddContent. AddContent converts library notifications into UI models, unrolls
 * lists by calling itself, and skips any Id already recorded in alreadyShowedNotifications. After
 * showing a notification it sends an Update request carrying that Id for the Notifications
 * section. Failures in either method are sent as a log request and reported as false, while the
 * remaining interface members do nothing but return true.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    internal class NotificationController : IMCUIControllerBase
    {
        /// <summary>
        /// Ids shown during this controller's lifetime; nothing in this class removes entries, so a
        /// notification read again by a later Load is not shown twice.
        /// </summary>
        private List<Guid> alreadyShowedNotifications = new();
        public async Task<bool> AddContent(object Content)
        {
            try
            {
                // A single library notification is replaced by its UI model; when the conversion
                // returns null, the original object is kept and tested by the branches below as
                // is.
                if (Content is CLib.Models.Notification newNotif1)
                {
                    var IssueConverted = ObjectHelper.GetConvertedObject<Models.Notification>(newNotif1);
                    if(IssueConverted != null)
                    {
                        Content = IssueConverted;
                    }
                }
                if (Content is List<CLib.Models.Notification> ManyNotifications)
                {
                    foreach (var Notification in ManyNotifications)
                    {
                        // Each list item goes back through AddContent on its own, so it gets the
                        // same conversion and duplicate check; the inner results are ignored.
                        await AddContent(Notification);
                    }
                }
                else if (Content is Models.Notification newNotif && !alreadyShowedNotifications.Any(g => g.Equals(newNotif.Id)))
                {
                    // The Id is recorded before showing, so a repeat call for the same Id falls
                    // through to the final return true without a second popup.
                    alreadyShowedNotifications.Add(newNotif.Id);
                    // The Windows notification task is discarded, not awaited, while the Update
                    // request below is awaited.
                    _ = WINNotificationManager.ThrowNotification(newNotif);
                    _ = await UIRoute.MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest()
                    {
                        Type = MCClientRequestType_e.ControlDataRequest,
                        Body = new MCDataRequest()
                        {
                            Type = DataRequestType_e.Update,
                            Information = newNotif.Id,
                            RelatedSection = Sections_e.Notifications
                        }
                    });
                    return true;
                }

                // Duplicates, unrecognised content and finished lists also end here as success.
                return true;
            }
            catch (Exception ex)
            {
                _ = UIRoute.MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest()
                {
                    Type = MCClientRequestType_e.LogRequest,
                    Body = new Log()
                    {
                        Name = "MCUI-NOTIFICATIONCONTROLLER-ADDCONTENT",
                        Category= LogCategory_e.CatchException,
                        Value = ex.ToString()
                    }
                });
            }
            
            return false;
        }

        public async Task<bool> Load()
        {
            try
            {
                // The as cast yields null when the bridge answers with anything other than this
                // list type, which makes Load return false.
                List<CLib.Models.Notification>? Notifications = await UIRoute.MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest()
                {
                    Type = MCClientRequestType_e.ControlDataRequest,
                    Body = new MCDataRequest()
                    {
                        Type = DataRequestType_e.Read,
                        RelatedSection = Sections_e.Notifications
                    }
                }) as List<CLib.Models.Notification>;

                if (Notifications != null)
                {
                    // A null conversion becomes an empty list, so Load still returns true with
                    // nothing shown.
                    var UIList = ObjectHelper.GetConvertedObject<List<Models.Notification>>(Notifications) ?? new();
                    foreach (var Notification in UIList)
                    {
                        if (!Notification.ItsRead)
                            _ = await AddContent(Notification);
                    }
                    return true;
                }
            }
            catch (Exception ex)
            {
                _ = UIRoute.MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest()
                {
                    Type = MCClientRequestType_e.LogRequest,
                    Body = new Log()
                    {
                        Name = "MCUI-NOTIFICATIONCONTROLLER-LOAD",
                        Category = LogCategory_e.CatchException,
                        Value = ex.ToString()
                    }
                });
            }

            return false;
        }

        /// <summary>
        /// This member and the two below perform no action and always return true.
        /// </summary>
        public async Task<bool> RemoveContent(object Id)
        {
            return true;
        }

        public async Task<bool> Request(object data)
        {
            return true;
        }

        public async Task<bool> ApplySearchFilter(object filter)
        {
            return true;
        }
    }
}
