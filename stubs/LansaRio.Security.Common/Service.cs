// Stand-in for the LansaRio Security framework's service side (LansaRio.Security.Common): the
// security service that hosts the user providers, its settings pages' contracts and its configuration.
using System;
using System.Configuration;
using System.Drawing;

namespace LansaRio.Security.Common
{
    public delegate void ServiceClosedDelegate();

    public interface ISecurityService
    {
        GlobalProperties GlobalProps { get; }
        Credentials AuthenticatedCredentials { get; }
        event ServiceClosedDelegate Closed;
        AuthenticationInfo AuthenticateUser(AuthenticationParameters parameters);
        void Close();
    }

    public class Credentials
    {
        public Credentials(User user) { User = user; }
        public User User { get; private set; }
    }

    /// <summary>The security service as its host starts it, with the user who signed in to it.</summary>
    public class SecurityService : ISecurityService
    {
        public SecurityService(User user)
        {
            AuthenticatedCredentials = new Credentials(user);
            GlobalProps = new GlobalProperties();
        }

        public GlobalProperties GlobalProps { get; private set; }
        public Credentials AuthenticatedCredentials { get; private set; }
        public event ServiceClosedDelegate Closed;

        public AuthenticationInfo AuthenticateUser(AuthenticationParameters parameters)
        {
            return GlobalUsers.Instance.Authenticate(parameters);
        }

        public void Close()
        {
            if (Closed != null) Closed();
        }
    }

    /// <summary>The service's settings: the host program's appSettings.</summary>
    public class Config
    {
        public static Config Instance { get; } = new Config();

        public string GetStringValue(string key, string defaultValue)
        {
            return ConfigurationManager.AppSettings[key] ?? defaultValue;
        }
    }

    /// <summary>The window that hosts a settings page.</summary>
    public interface IGSModalHostForm { }

    /// <summary>A settings page: its name and image.</summary>
    public interface ISettingsGroup
    {
        Image Image { get; }
        string Name { get; }
    }

    public interface IUserSettingsCategory : ISettingsGroup
    {
        object EditPanel(User user, ISecurityService service, IGSModalHostForm hostForm);
        SecurityId RequiredUserGroup { get; }
        void Update(User user);
    }

    public interface IGroupSettingsCategory : ISettingsGroup
    {
        object EditPanel(UserGroup group, IGSModalHostForm hostForm);
        bool IsVisibile(UserGroup group);
        void Update(UserGroup group);
    }
}
