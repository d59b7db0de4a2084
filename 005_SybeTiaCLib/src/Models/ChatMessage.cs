/*
 * Immutable chat message for a channel, sent by a user, a device or both; Validate enforces that
 * at least one sender ID is set.
 */
using System;

namespace SybeTia.CLib.Models;

public class ChatMessage
{
    public string RawMessage { get; init; } = string.Empty;
    public required Guid ChannelId { get; init; }
    public Guid? UserId { get; init; }
    public UserProfile? UserProfile { get; init; }
    public Guid? DeviceId { get; init; }
    public DeviceProfile? DeviceProfile { get; init; }

    public ChatMessage()
    {
    }

    /// <summary>
    /// Only the two IDs are checked, so a message with a profile object but neither ID still
    /// throws.
    /// </summary>
    public void Validate()
    {
        // Validação: pelo menos um dos dois deve existir
        if (!UserId.HasValue && !DeviceId.HasValue)
        {
            throw new ArgumentException("Either UserId or DeviceId must be provided.");
        }
    }
}
