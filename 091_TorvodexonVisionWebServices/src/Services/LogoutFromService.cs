/*
 * Logs the current session out. The login service from the service locator is asked whether a user
 * is logged in, and only then is LogOut called, with an empty string, on the session's current
 * connector; otherwise nothing happens.
 */
using System;
using Torvodex.onVision.WSDataProvider.Admin;
using System.Security.Principal;

namespace Torvodex.onVision.WebServices.Services
{
    public class LogoutFromService : ILogoutFromService
    {
        public void Logout()
        {
            ILoginFromService loginService = ServiceLocator.Instance.GetService<ILoginFromService>();
            if (loginService.IsLoggedIn)
            {
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                connector.LogOut(String.Empty);
            }
            return;
        }
    }
}
