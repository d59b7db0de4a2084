/*
 * Request naming, by required GUID, the notification to mark as read.
 */
namespace SybeTia.CLib.Models;

public class MarkNotificationAsReadRequest
{
    public required Guid Identifier { get; set; }
}
