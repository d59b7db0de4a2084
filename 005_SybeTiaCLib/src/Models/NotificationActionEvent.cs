namespace SybeTia.CLib.Models
{
    /// <summary>
    /// A button on a notification that opens the given URL.
    /// </summary>
    public class NotificationActionEvent
    {

        /// <summary>
        /// Title displayed in the action button
        /// </summary>
        public required string Title { get; set; }


        /// <summary>
        /// Suggestion/Help URL
        /// </summary>
        public required string Url { get; set; }
    }
}
