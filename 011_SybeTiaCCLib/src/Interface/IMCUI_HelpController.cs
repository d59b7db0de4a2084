/*
 * Web controller that also handles navigation change requests asynchronously.
 */
using SybeTia.CCLib.Models;
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCUI_HelpController :IMCUIWebController
    {
        public Task NavigationChangeRequest(MCUINavigationChangeRequest request);

    }
}
