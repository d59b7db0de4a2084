/*
 * Tray icon update payload; every field is nullable, so any of them may be left unset.
 */
namespace SybeTia.CCLib.Models;

public class TrayIconUpdatePayload
{
    public string? Status { get; set; }
    public bool? IsConnected { get; set; }
    public bool? PassavanteServerActive { get; set; }
    public string? Message { get; set; }
    public int? PendingMessagesCount { get; set; }
}
