// Stand-in for the LansaRio Security service's client library (LansaRio.Security.Client): a client
// connection to the security service that stubs/LansaRio.Security.Common holds in this process (its
// users, groups and global properties); sign-on checks the service's users.
using LansaRio.Security.Common;

namespace LansaRio.Security.Client
{
    public class ClientSecurityServiceFactory
    {
        public ISecurityService CreateClientService()
        {
            return new ClientSecurityService();
        }
    }

    /// <summary>One client connection; the service's global properties are shared by all.</summary>
    public class ClientSecurityService : ISecurityService
    {
        private static readonly GlobalProperties ServiceProperties = new GlobalProperties();

        public GlobalProperties GlobalProps { get { return ServiceProperties; } }
        public Credentials AuthenticatedCredentials { get; private set; }
        public event ServiceClosedDelegate Closed;

        public AuthenticationInfo AuthenticateUser(AuthenticationParameters parameters)
        {
            AuthenticationInfo info = GlobalUsers.Instance.Authenticate(parameters);
            if (info.Authenticated) AuthenticatedCredentials = new Credentials(info.User);
            return info;
        }

        public void Close()
        {
            if (Closed != null) Closed();
        }
    }
}
