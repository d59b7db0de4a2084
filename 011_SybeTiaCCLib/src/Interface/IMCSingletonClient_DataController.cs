/*
 * Data controller for the singleton client: async load and update check.
 */
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCSingletonClient_DataController : IMCClient_CLControllerBase
    {
        public Task<bool> Load();
        public Task CheckForUpdates();
    }
}
