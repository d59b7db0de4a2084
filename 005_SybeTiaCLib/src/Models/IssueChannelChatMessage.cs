/*
 * Chat message kept in an issue channel with sender, send time and attachment IDs; ID and SentAt
 * default to a new GUID and local now.
 */
namespace SybeTia.CLib.Models;

public class IssueChannelChatMessage
{
    public Guid ID { get; set; } = Guid.NewGuid();
    public string RawMessage { get; set; } = string.Empty;
    public string SenderName { get; set; } = string.Empty;
    public Guid ChannelId { get; set; } = Guid.Empty;
    public DateTime SentAt { get; set; } = DateTime.Now;
    public IEnumerable<Guid> AttachmentsIds { get; set; } = [];
}
