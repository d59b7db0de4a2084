using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.CCLib.Interface;

namespace SybeTia.Client.Controllers
{
    /// <summary>
    /// Sign-in state is held only in AuthStatus; nothing in this class sets it, so LogOut reports
    /// true only if it is set elsewhere.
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
            return true;
        }

        public async Task<bool> LogOut()
        {            
            if(this.AuthStatus)
                return true;
            return false;
        }
        #endregion
    }
}
