/*
 * Client for the service side, with a back-reference to the service it connects to, a data
 * controller, a tray icon as object, and async Connect and Disconnect returning bool.
 */
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCSingletonClient : IMCClient_Base
    {
        public IMCService SERVICE { get; }
        public IMCSingletonClient_DataController DataController { get; }
        public Task<bool> Connect(IMCService service);
        public Task<bool> Disconnect();

        public object TrayIcon { get; }
    }
}
