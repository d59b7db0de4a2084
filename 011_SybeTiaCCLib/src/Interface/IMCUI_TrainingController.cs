namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_TrainingController : IMCUIStandardController
    {
    }
}
