namespace SybeTia.CLib.Models
{
    /// <summary>
    /// Reply sent for one notification. A null Identifier means the notification came from xml code
    /// rather than a stored record.
    /// </summary>
    public class NotificationAnswerRequest
    {
        /// <summary>
        /// Null if notification is triggered by a addin xml code
        /// </summary>
        public Guid? Identifier { get; set; }


        /// <summary>
        /// Anwser from notification, 'YES' 'NO' 'ENTER'
        /// </summary>
        public string Answer { get; set; } = string.Empty;
    }
}
