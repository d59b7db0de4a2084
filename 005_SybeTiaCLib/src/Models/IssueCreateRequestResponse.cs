/*
 * Reply to issue creation carrying the created Issue and a message.
 */
namespace SybeTia.CLib.Models;

public class IssueCreateRequestResponse
{
    public Issue Result { get; set; }
    public string Message { get; set; } = string.Empty;
}
