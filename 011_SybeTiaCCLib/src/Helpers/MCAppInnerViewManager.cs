using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using System.Threading.Tasks;

namespace SybeTia.AppInnerView.Lib
{
    /// <summary>
    /// Opens inner-view windows by starting the AppInnerView program with the address, so its host
    /// loads no WPF itself.
    /// </summary>
    public class MCAppInnerViewManager : IMCAppInnerView
    {
        public Task OpenNewIndowWindow(string BaseUrl)
        {
            ExeManager.ExecuteAppByName("AppInnerView", null, BaseUrl);
            return Task.CompletedTask;
        }
    }
}
