/*
 * Adds GetView, which returns the controller's view untyped.
 */
namespace SybeTia.CCLib.Interface
{
    public interface IMCUIStandardController : IMCUIControllerBase
    {
        public object GetView();

    }
}
