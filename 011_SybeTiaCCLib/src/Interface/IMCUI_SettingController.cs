/*
 * Settings controller with async callbacks for the check-for-updates result, the update-now
 * response and update progress info.
 */
using SybeTia.CCLib.Models;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_SettingController : IMCUIStandardController
    {
        public Task OnReceivedCheckForUpdatesResponse(MCVersion version);
        public Task OnReceivedUpdateNowResponse(UpdateNowResponse response);
        public Task OnUpdateInProgress(UpdateInProgressInfo info);
    }
}
