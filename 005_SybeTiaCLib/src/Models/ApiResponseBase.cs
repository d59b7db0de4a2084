/*
 * Common reply shape for API calls: a success flag plus a message, which LogInResponse extends.
 */
namespace SybeTia.CLib.Models;

public class ApiResponseBase
{
    public bool Success { get; set; }
    public string Message { get; set; }
}
