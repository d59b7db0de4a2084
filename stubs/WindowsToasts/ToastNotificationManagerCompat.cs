// Stand-in for the toast toolkit package Microsoft.Toolkit.Uwp.Notifications (notifier, history, activation):
// there is no Windows notification centre here, so a shown toast is written to the console and kept in History.
using System.Xml.Linq;
using Windows.UI.Notifications;

namespace Microsoft.Toolkit.Uwp.Notifications
{
    public delegate void OnActivated(ToastNotificationActivatedEventArgsCompat e);

    public class ToastNotificationActivatedEventArgsCompat
    {
        public string Argument { get; set; }
    }

    public static class ToastNotificationManagerCompat
    {
        /// <summary>
        /// Raised by Windows when the user clicks a toast; nothing here raises it.
        /// </summary>
        public static event OnActivated OnActivated;

        public static ToastNotificationHistoryCompat History { get; } = new ToastNotificationHistoryCompat();

        public static ToastNotifierCompat CreateToastNotifier() => new ToastNotifierCompat();
    }

    public class ToastNotifierCompat
    {
        public void Show(ToastNotification toast)
        {
            foreach (var text in XDocument.Parse(toast.Content.GetXml()).Descendants("text").Select(t => t.Value).Where(t => !string.IsNullOrWhiteSpace(t)))
            {
                Console.WriteLine("[toast] " + text);
            }

            ToastNotificationManagerCompat.History.Add(toast);
        }
    }

    public class ToastNotificationHistoryCompat
    {
        private readonly List<ToastNotification> _toasts = new List<ToastNotification>();

        internal void Add(ToastNotification toast)
        {
            lock (_toasts)
            {
                // A toast with the same tag replaces the earlier one.
                _toasts.RemoveAll(t => toast.Tag != null && t.Tag == toast.Tag);
                _toasts.Add(toast);
            }
        }

        public void Remove(string tag)
        {
            lock (_toasts)
            {
                _toasts.RemoveAll(t => t.Tag == tag);
            }
        }
    }
}
