namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_SolidCAMBotController : IMCUIWebController
    {
    }
}
