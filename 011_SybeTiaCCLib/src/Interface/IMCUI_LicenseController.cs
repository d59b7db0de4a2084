/*
 * Standard controller that can refresh its license status icon.
 */
namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_LicenseController : IMCUIStandardController
    {
        public void UpdateLicenseStatusIcon();
    }
}
