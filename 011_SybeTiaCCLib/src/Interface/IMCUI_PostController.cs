namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_PostController : IMCUIStandardController
    {
    }
}
