/*
 * Inner view window request holding only a required base URL.
 */
namespace SybeTia.CCLib.Models
{
    public class OpenAppInnerViewWindowRequest
    {
        public required string BaseUrl { set; get; }
    }
}
