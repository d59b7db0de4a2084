/*
 * Contract to open a new window from a base URL.
 */
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCAppInnerView
    {
        Task OpenNewIndowWindow(string BaseUrl);
    }
}
