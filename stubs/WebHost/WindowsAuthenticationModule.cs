// Stand-in for the web server's Windows authentication (IIS's, which Mono's System.Web lacks):
// registered in the application's web.config, it makes each request's user the account that the
// server runs under, as a Windows logon of that account would.
using System;
using System.Security.Principal;
using System.Web;

namespace WebHost
{
    public class WindowsAuthenticationModule : IHttpModule
    {
        public void Init(HttpApplication application)
        {
            application.AuthenticateRequest += (sender, e) =>
            {
                HttpContext context = ((HttpApplication)sender).Context;
                if (context.User == null || !(context.User.Identity is WindowsIdentity))
                    context.User = new WindowsPrincipal(WindowsIdentity.GetCurrent());
            };
        }

        public void Dispose()
        {
        }
    }
}
