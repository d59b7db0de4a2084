namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_SolutionController : IMCUIStandardController
    {
    }
}
