using System;
using System.Collections.Generic;
using System.DirectoryServices;
using Dorveren.BI.Repository.Sso;
using Dorveren.BI.Repository.SsoApi;
using Dorveren.BI.Repository.SsoProvider;

namespace Dorveren.BI.Repository.SsoProvider
{
   /// <summary>
   /// What a sign-on provider offers the repository: signing a user on, and finding users,
   /// groups and their memberships.
   /// </summary>
   public interface ISsoProvider
   {
      Guid ProviderType { get; }
      SsoUser Authenticate(string userName, string password);
      IEnumerable<SsoUser> SearchUsers(string searchPattern);
      IEnumerable<SsoGroup> SearchGroups(string searchPattern);
      IEnumerable<string> GetUserGroups(SsoUser user);
      List<SsoUser> GetGroupUsers(SsoGroup group);
      SsoMember GetMember(SsoMemberType type, string name, string identifier);
   }
}

namespace AlnoLix.LdapSsoProvider
{
   /// <summary>
   /// The LDAP / Active Directory sign-on provider. Searches bind with the configured
   /// administrator, or, where that fails, with the signed-on user.
   /// </summary>
   public class LdapSsoProvider : ISsoProvider
   {
      private readonly LdapSsoProviderConfiguration _configuration;
      private readonly string _userName;
      private readonly string _password;

      public LdapSsoProvider(LdapSsoProviderConfiguration configuration)
         : this(configuration, null, null)
      {
      }

      public LdapSsoProvider(LdapSsoProviderConfiguration configuration, string userName, string password)
      {
         _configuration = configuration;
         _userName = userName;
         _password = password;
      }

      public Guid ProviderType
      {
         get { return SsoDefinition.LdapProviderType; }
      }

      private LdapHelper Helper()
      {
         return new LdapHelper(_userName, _password, _configuration, ProviderType);
      }

      /// <summary>
      /// The directory user of that name when the directory accepts the password for it, else
      /// null. An empty password is refused (the directory would take it as an anonymous bind).
      /// </summary>
      public SsoUser Authenticate(string userName, string password)
      {
         if (string.IsNullOrEmpty(userName) || string.IsNullOrEmpty(password))
            return null;
         var helper = new LdapHelper(userName, password, _configuration, ProviderType);
         var user = helper.GetMember(SsoMemberType.User, userName, null) as SsoUser;
         if (user == null)
            return null;
         string fqn = helper.GetUserFqn(user.Identifier);
         if (string.IsNullOrEmpty(fqn))
            return null;
         using (var entry = new DirectoryEntry(_configuration.GetAddress(), fqn, password, AuthenticationTypes.None))
         {
            try
            {
               // Reading the root entry binds with the user's name and password.
               entry.RefreshCache();
               return user;
            }
            catch (Exception ex)
            {
               Log.Singleton.WriteDebug(LogId.UserGroups, "{0}.Authenticate: bind as '{1}' refused: {2}", GetType().FullName, fqn, ex.Message);
               return null;
            }
         }
      }

      public IEnumerable<SsoUser> SearchUsers(string searchPattern)
      {
         return Helper().SearchUsers(searchPattern);
      }

      public IEnumerable<SsoGroup> SearchGroups(string searchPattern)
      {
         return Helper().SearchGroups(searchPattern);
      }

      public IEnumerable<SsoUser> GetAllUsers(string context)
      {
         return Helper().GetAllUsers(context);
      }

      public IEnumerable<SsoGroup> GetAllGroups(string context)
      {
         return Helper().GetAllGroups(context);
      }

      public IEnumerable<string> GetUserGroups(SsoUser user)
      {
         return Helper().GetUserGroups(user);
      }

      public List<SsoUser> GetGroupUsers(SsoGroup group)
      {
         return Helper().GetGroupUsers(group);
      }

      public SsoMember GetMember(SsoMemberType type, string name, string identifier)
      {
         return Helper().GetMember(type, name, identifier);
      }
   }
}
