/*
 * Logs in through the shared client while holding its session lock, then loads locales, and
 * reports success only when both calls return true. The combined result is stored in AuthStatus,
 * which LogOut then reads.
 */
using Microsoft.Toolkit.Uwp.Notifications;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using System;
using System.Threading.Tasks;
using Microsoft.Win32;
using ToastNotificationManagerCompat = Microsoft.Toolkit.Uwp.Notifications.ToastNotificationManagerCompat;

namespace SybeTia.SingletonClient.Controllers
{
    internal class AuthController : IMCClient_AuthController
    {
        private bool AuthStatus;

        public IMCSingletonClient MCClient => _MCCLient;

        public MCSingletonClient _MCCLient { get; set; }

        public AuthController(MCSingletonClient MCClient)
        {
            _MCCLient = MCClient;
        }

        public async Task<bool> LogIn()
        {
            // The lock is released in finally, so a LogIn or LoadLocales call that throws does not
            // leave other callers waiting on the lock.
            await _MCCLient._sessionLock.WaitAsync().ConfigureAwait(false);
            try
            {
                var apiAuth = await _MCCLient.LogIn().ConfigureAwait(false);
                AuthStatus = apiAuth;

                var locales = await _MCCLient.LoadLocales().ConfigureAwait(false);
                AuthStatus = AuthStatus && locales;


                return AuthStatus;
            }
            finally
            {
                _MCCLient._sessionLock.Release();
            }
        }

        public async Task<bool> LogOut()
        {
            if (AuthStatus) return true;

            return false;
        }
    }
}
