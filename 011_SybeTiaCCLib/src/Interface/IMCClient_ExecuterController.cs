/*
 * Request takes an execution request and returns an untyped result; Load receives the tool list.
 */
using SybeTia.CCLib.Models;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCClient_ExecuterController : IMCClient_CLControllerBase
    {
        public Task<object> Request(MCExecutionRequest data);
        public Task Load(List<SybeTia.CLib.Models.Tool> toolsData);
    }
}
