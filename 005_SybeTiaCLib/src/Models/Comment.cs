/*
 * Comment with author profiles; Id and CreatedAt stay empty and minimum until set.
 */
namespace SybeTia.CLib.Models;

public class Comment
{
    public Guid Id { get; set; } = Guid.Empty;
    public UserProfile User { get; set; }
    public DeviceProfile Device { get; set; }
    public required string Content { get; set; }
    public DateTime CreatedAt { get; set; } = DateTime.MinValue;
}
