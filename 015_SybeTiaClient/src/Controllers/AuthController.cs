using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Interface;

namespace SybeTia.Client.Controllers
{
    /// <summary>
    /// Sign-in state is held only in AuthStatus: the service signs the device in, so LogIn only
    /// marks the client as signed in and LogOut reports whether it was.
    /// </summary>
    internal class AuthController : IMCClient_AuthController
    {
        bool AuthStatus = false;
        public IMCClient MCClient { get => this._MCCLient; }
        public MCClient _MCCLient { get;  set; }

        public AuthController(MCClient MCClient)
        {
            this._MCCLient = MCClient;
        }

        #region external
        public async Task<bool> LogIn()
        {
            this.AuthStatus = true;
            return true;
        }

        public async Task<bool> LogOut()
        {            
            if(this.AuthStatus)
            {
                this.AuthStatus = false;
                return true;
            }
            return false;
        }
        #endregion
    }
}
