
/*
 * Web controller with a title, a settable opened URL and an untyped handler for web resource
 * requests.
 */
namespace SybeTia.CCLib.Interface
{
    public interface IMCUIWebController : IMCUIControllerBase
    {
        public string Title { get; }
        public string OpenedUrl { get; set; }
        public void MyWeb_CoreWebView2_WebResourceRequested(object sender, object e);
    }
}
