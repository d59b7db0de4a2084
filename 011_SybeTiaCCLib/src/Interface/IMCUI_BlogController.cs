namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_BlogController : IMCUIStandardController
    {
    }
}
