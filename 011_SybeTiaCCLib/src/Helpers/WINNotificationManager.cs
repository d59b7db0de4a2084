/*
 * Turns Notification objects into Windows toast XML, either from the notification's own XmlCode or
 * from a ToastContentBuilder, and shows them one at a time. Every ThrowNotification overload ends
 * in FinishNotificationThrown, which enqueues the toast under a lock and starts a background loop
 * if none is running. That loop shows one toast, waits five seconds and repeats until the queue is
 * empty. SentNotifications records what was sent, so ClearToastsByCategory and RemoveByIdentifier
 * can later remove toasts from the notification history by id.
 */
using Microsoft.Toolkit.Uwp.Notifications;
using SybeTia.CLib.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Windows.Data.Xml.Dom;
using Windows.UI.Notifications;
using NotificationCategories_e = SybeTia.CLib.Const.NotificationCategories_e;
using NotificationImportance_e = SybeTia.CLib.Const.NotificationImportance_e;


using SybeTia.CCLib.Const;

namespace SybeTia.CCLib.Helpers
{
    public static class WINNotificationManager
    {
        /// <summary>
        /// Public mutable list: entries are added by TryBuildXmlToast and
        /// GenerateToastContentBuilder and removed by category or id. It is not guarded by
        /// ToastQueueLock.
        /// </summary>
        public static List<Notification> SentNotifications = new List<Notification>();

        /// <summary>
        /// Toasts waiting to be shown, each paired with the notification whose Id becomes the toast
        /// tag. The queue is only touched inside ToastQueueLock.
        /// </summary>
        private static readonly Queue<(Notification notification, XmlDocument toastXml)> PendingToasts = new Queue<(Notification notification, XmlDocument toastXml)>();

        private static readonly object ToastQueueLock = new object();

        private static readonly TimeSpan ToastInterval = TimeSpan.FromSeconds(5);

        /// <summary>
        /// True while a ProcessToastQueueAsync loop is running. It is read and written only under
        /// ToastQueueLock, so at most one loop runs at a time.
        /// </summary>
        private static bool _isProcessingToastQueue;

        /// <summary>
        /// Uses the notification's XmlCode when it parses and otherwise builds the standard
        /// content. Either way the toast is queued, not shown at once.
        /// </summary>
        public static void ThrowNotification(Notification notification)
        {
            if (TryBuildXmlToast(notification, out XmlDocument toastBridge))
            {
                FinishNotificationThrown(notification, toastBridge);

                return;
            }

            var toastContent = GenerateToastContentBuilder(notification);

            XmlDocument toastXml = toastContent.GetToastContent().GetXml();

            FinishNotificationThrown(notification, toastXml);
        }

        /// <summary>
        /// Loads XmlCode into toastXml. Blank or malformed XML returns false and leaves an empty
        /// document in the out parameter; success also records the notification in
        /// SentNotifications.
        /// </summary>
        private static bool TryBuildXmlToast(Notification notification, out XmlDocument toastXml)
        {
            toastXml = new XmlDocument();

            if (string.IsNullOrWhiteSpace(notification.XmlCode))
            {
                return false;
            }

            try
            {
                toastXml.LoadXml(notification.XmlCode);

                SentNotifications.Add(notification);

                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// The flag is checked and set in the same lock as the enqueue, so an item added while a
        /// loop is running is picked up by that loop. The loop itself is started fire-and-forget
        /// outside the lock.
        /// </summary>
        private static void FinishNotificationThrown(Notification notification, XmlDocument toastXml)
        {
            lock (ToastQueueLock)
            {
                PendingToasts.Enqueue((notification, toastXml));

                if (_isProcessingToastQueue)
                {
                    return;
                }

                _isProcessingToastQueue = true;
            }

            _ = ProcessToastQueueAsync();
        }

        /// <summary>
        /// The flag is cleared inside the same lock that found the queue empty, so an item enqueued
        /// after that check starts a new loop instead of waiting on this one. Failures from Show or
        /// from the delay are ignored, so one bad toast does not stop the queue. The delay also
        /// follows the last toast, so a toast queued within five seconds of the previous one still
        /// waits its turn.
        /// </summary>
        private static async Task ProcessToastQueueAsync()
        {
            while (true)
            {
                (Notification notification, XmlDocument toastXml) next;

                lock (ToastQueueLock)
                {
                    if (PendingToasts.Count == 0)
                    {
                        _isProcessingToastQueue = false;

                        break;
                    }

                    next = PendingToasts.Dequeue();
                }

                try
                {
                    var toastNotification = GenerateToastNotification(next.toastXml, next.notification.Id);

                    ToastNotificationManagerCompat.CreateToastNotifier().Show(toastNotification);
                }
                catch (Exception)
                {
                }

                try
                {
                    await Task.Delay(ToastInterval).ConfigureAwait(false);
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Removes every sent toast of the category from history, iterating over a copy of the
        /// list. It then drops those entries from SentNotifications in one pass.
        /// </summary>
        public static void ClearToastsByCategory(NotificationCategories_e category)
        {
            foreach (var notification in SentNotifications.ToList())
            {
                if (notification.Category == category)
                {
                    RemoveByIdentifier(notification.Id, false);
                }
            }

            SentNotifications.RemoveAll(n => n.Category == category);
        }

        /// <summary>
        /// History.Remove matches the tag set in GenerateToastNotification, which is the Id string;
        /// by default the SentNotifications entry is kept.
        /// </summary>
        public static void RemoveByIdentifier(Guid identifier, bool RemoveFromSent = false)
        {
            ToastNotificationManagerCompat.History.Remove(identifier.ToString());

            if (RemoveFromSent)
            {
                SentNotifications.RemoveAll(n => n.Id == identifier);
            }
        }

        /// <summary>
        /// Builds the toast body. The first text line joins, with " - ", the optional prefix, the
        /// localized category title read from the CATEGORIES section under "&lt;category
        /// name&gt;_TITLE", and the notification's title when it is not blank. The second line is
        /// the description. High and Critical importance both use the Reminder scenario; sound is
        /// silenced and the logo path comes from the current theme. Calling this also adds the
        /// notification to SentNotifications before anything is queued.
        /// </summary>
        public static ToastContentBuilder GenerateToastContentBuilder(Notification notification)
        {
            var titleArray = new List<string>();

            // The "SybeTia" prefix is added only when running hosted, not stand-alone or unknown.
            // An example title is "SybeTia - <category title> - <title>".
            if (CGenerals.CurrentBridgeType != MCAppInstanceType_e.StandAlone && CGenerals.CurrentBridgeType != MCAppInstanceType_e.None)
            {
                titleArray.Add($"SybeTia");
            }

            titleArray.Add($"{CLib.Helpers.ObjectHelper.GetPropertyValue(LocalesManager.CurrentLocale.SECTIONS.NOTIFICATIONS.CATEGORIES, Enum.GetName<NotificationCategories_e>(notification.Category) + "_TITLE")}");

            if (!string.IsNullOrEmpty(notification.Title) && !string.IsNullOrWhiteSpace(notification.Title))
            { 
                titleArray.Add(notification.Title);
            }


            string logoPath = CGenerals.GetLogoPathByTheme();

            // The Identifier and Category arguments are passed back to the app when the user
            // activates the toast.
            ToastContentBuilder toastContent = new ToastContentBuilder()
                .AddArgument("Identifier", notification.Id.ToString())
                .AddArgument("Category", Enum.GetName<NotificationCategories_e>(notification.Category))
            .AddText(string.Join(" - ", titleArray))
            .AddText(notification.Description)
            .SetToastScenario(notification.Importance == NotificationImportance_e.High ? ToastScenario.Reminder : (notification.Importance == NotificationImportance_e.Critical ? ToastScenario.Reminder : ToastScenario.Default))//Warns you of new event using a popup in addition to the normal notification.
            .AddAudio(new Uri("ms-winsoundevent:Notification.Default"), silent: true)
                .AddAppLogoOverride(new Uri(logoPath, UriKind.Absolute), ToastGenericAppLogoCrop.None, "SybeTia");

            SentNotifications.Add(notification);

            return toastContent;
        }

        /// <summary>
        /// The tag is set to the identifier, which is what RemoveByIdentifier later uses to find
        /// this toast.
        /// </summary>
        public static ToastNotification GenerateToastNotification(XmlDocument toastContent, Guid identifier)
        {
            ToastNotification toast = new ToastNotification(toastContent);

            toast.Tag = identifier.ToString();

            return toast;
        }

        /// <summary>
        /// Adds one button whose FilePath argument carries openFilePathEvent; this overload never
        /// uses XmlCode.
        /// </summary>
        public static void ThrowNotification(Notification notification, string openFilePathEvent, string buttontitle)
        {
            var toastContent = GenerateToastContentBuilder(notification);

            toastContent = toastContent.AddButton(new ToastButton().SetContent(buttontitle).AddArgument("FilePath", openFilePathEvent));

            FinishNotificationThrown(notification, toastContent.GetToastContent().GetXml());
        }

        /// <summary>
        /// Adds the caller's buttons, in list order, to the builder-generated toast.
        /// </summary>
        public static void ThrowNotification(Notification notification, List<ToastButton> actionOptions)
        {
            var toastContent = GenerateToastContentBuilder(notification);

            foreach (var option in actionOptions)
            {
                toastContent = toastContent.AddButton(option);
            }

            FinishNotificationThrown(notification, toastContent.GetToastContent().GetXml());
        }

        /// <summary>
        /// XmlCode is used only when preferXmlCode is true, and then actionEvents are ignored. A
        /// null actionEvents list adds no buttons. Each event whose Url fails
        /// TrustedUrlValidator.IsTrusted is skipped without any report.
        /// </summary>
        public static void ThrowNotification(Notification notification, List<NotificationActionEvent> actionEvents, bool preferXmlCode = false)
        {
            if (preferXmlCode && TryBuildXmlToast(notification, out XmlDocument toastBridge))
            {
                FinishNotificationThrown(notification, toastBridge);

                return;
            }

            var toastContent = GenerateToastContentBuilder(notification);

            foreach (var actionEvent in actionEvents ?? new List<NotificationActionEvent>())
            {
                if (!CLib.Helpers.TrustedUrlValidator.IsTrusted(actionEvent.Url))
                {
                    continue;
                }

                toastContent = toastContent.AddButton(new ToastButton().SetContent(actionEvent.Title).AddArgument("TrustedUrl", actionEvent.Url));
            }

            FinishNotificationThrown(notification, toastContent.GetToastContent().GetXml());
        }
    }
}
