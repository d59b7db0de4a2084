/*
 * Login reply that adds the session to the success flag and message.
 */
namespace SybeTia.CLib.Models;

public class LogInResponse : ApiResponseBase
{
    public Session Session { get; set; }
}
