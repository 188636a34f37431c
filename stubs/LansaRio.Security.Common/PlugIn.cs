// Stand-in for the LansaRio Security framework's plug-in contract (LansaRio.Security.Common.PlugIn):
// the user-provider base class and the registry of the providers.
using System.Collections.Generic;

namespace LansaRio.Security.Common.PlugIn
{
    public class AuthenticationContext { }

    public class Authenticator
    {
        public enum AuthenticatorType { Interactive, Service }
    }

    public class ExtensionFunctions { }

    public interface IUserProviderMenu { }

    public class UpdateTransactionContext { }

    /// <summary>A user provider that the security service loads.</summary>
    public abstract class BaseUserProvider
    {
        public abstract void AddAuthenticators(AuthenticationContext context, Authenticator.AuthenticatorType type);
        public abstract void AddAuthenticators(AuthenticationContext context);
        public abstract void AddExtensionFunctions(ExtensionFunctions funcs);
        public abstract void AddGroupIdentities(UserGroup group);
        public abstract void AddIdentities(User user);
        public abstract void CommitGroupChanged(UpdateTransactionContext context);
        public abstract void CommitUserChanged(UpdateTransactionContext context);
        public abstract IUserProviderMenu[] CreateUIElements(ISecurityService securityService);
        public abstract IGroupSettingsCategory[] GetGroupSettingsCategories(UserGroup group);
        public abstract IUserSettingsCategory[] GetUserSettingsCategories(User user);
        public abstract void Initialize(ISecurityService service);
        public abstract void OnGroupChanged(ISecurityService service, UserGroup group, UpdateTransactionContext context);
        public abstract bool OnGroupChanging(ISecurityService service, UserGroup group);
        public abstract void OnUserChanged(ISecurityService service, User user, UpdateTransactionContext context);
        public abstract bool OnUserChanging(ISecurityService service, User user);
        public abstract string ProviderResPrefix { get; }
        public abstract string ResolveDisplayValue(User user, string propId, string value);
        public abstract string ResolveLocalisedResource(string id);
        public abstract void RollbackGroupChanged(UpdateTransactionContext context);
        public abstract void RollbackUserChanged(UpdateTransactionContext context);
    }

    /// <summary>The providers registered with the security service.</summary>
    public class UserProviders
    {
        public static UserProviders Instance { get; } = new UserProviders();

        private readonly List<BaseUserProvider> _providers = new List<BaseUserProvider>();

        public IList<BaseUserProvider> Providers { get { return _providers.AsReadOnly(); } }

        public void Register(BaseUserProvider provider)
        {
            if (!_providers.Contains(provider)) _providers.Add(provider);
        }
    }
}
