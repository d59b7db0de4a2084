namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_WebinarController : IMCUIStandardController
    {
    }
}
