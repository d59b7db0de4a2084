/*
 * Async log in and log out, each reporting success as a bool.
 */
using System.Threading.Tasks;

namespace SybeTia.CCLib.Interface
{
    public interface IMCClient_AuthController : IMCClient_CLControllerBase
    {
        public Task<bool> LogIn();
        public Task<bool> LogOut();
    }
}
