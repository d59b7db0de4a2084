/*
 * IMCClient_Base holds the auth controller and logger that both client kinds share. IMCClient adds
 * data and executer controllers and async Connect and Disconnect, which report success as a bool.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCClient_Base
    {
        public IMCClient_AuthController AuthController { get; }
        public IMCLogger Logger { get; }
    }

    public interface IMCClient : IMCClient_Base
    {
        public IMCClient_DataController DataController { get; }
        public IMCClient_ExecuterController ExecuterController { get; }
        /// <summary>
        /// The caller passes its MCAppInstanceType_e: None, SldWorksAddin or StandAlone.
        /// </summary>
        public Task<bool> Connect(MCAppInstanceType_e bridgeType);
        public Task<bool> Disconnect();
    }
}
