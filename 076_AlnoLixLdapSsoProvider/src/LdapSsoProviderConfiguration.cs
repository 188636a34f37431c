using System;

namespace AlnoLix.LdapSsoProvider
{
   /// <summary>
   /// Settings of the LDAP sign-on provider: where the directory is, how to bind to it, and which
   /// queries and attributes describe its users and groups.
   /// </summary>
   [Serializable]
   public class LdapSsoProviderConfiguration
   {
      public LdapSsoProviderConfiguration()
      {
         Port = 389;
         AllUsersQuery = "(objectClass=user)";
         AllGroupsQuery = "(objectClass=group)";
         UserNameAttr = "sAMAccountName";
         UserIdAttr = "objectSid";
         UserDescAttr = "description";
         GroupNameAttr = "cn";
         GroupIdAttr = "objectSid";
         GroupDescAttr = "description";
         MembersAttr = "member";
         MemberOfAttr = "memberOf";
         PageSize = 1000;
         Secure = true;
         ShowUsersOfGroup = true;
      }

      /// <summary>Host name or address of the directory server.</summary>
      public string Server { get; set; }
      public int Port { get; set; }
      /// <summary>Distinguished name searches start at, e.g. "dc=example,dc=com".</summary>
      public string RootDirectory { get; set; }

      public string AdminUserName { get; set; }
      public string AdminPassword { get; set; }

      public string AllUsersQuery { get; set; }
      public string AllGroupsQuery { get; set; }
      public string UserNameAttr { get; set; }
      public string UserIdAttr { get; set; }
      public string UserDescAttr { get; set; }
      public string GroupNameAttr { get; set; }
      public string GroupIdAttr { get; set; }
      public string GroupDescAttr { get; set; }
      public string MembersAttr { get; set; }
      public string MemberOfAttr { get; set; }

      public bool ResultsPaging { get; set; }
      public int PageSize { get; set; }
      public int SizeLimit { get; set; }

      /// <summary>Read a user's groups from the groups' member attribute instead of the user's membership attribute.</summary>
      public bool FromGroups { get; set; }
      public bool ShowUsersOfGroup { get; set; }

      public bool None { get; set; }
      public bool Secure { get; set; }
      public bool Signing { get; set; }
      public bool Sealing { get; set; }
      public bool Ssl { get; set; }
      public bool ReadOnlyServer { get; set; }
      public bool Anonymous { get; set; }
      public bool FastBind { get; set; }
      public bool Delegation { get; set; }
      public bool ServerBind { get; set; }

      /// <summary>
      /// The ADsPath of the root directory: LDAP://server:port/root.
      /// </summary>
      public string GetAddress()
      {
         string address = "LDAP://" + Server + ":" + Port;
         if (!string.IsNullOrEmpty(RootDirectory))
         {
            address += "/" + RootDirectory;
         }
         return address;
      }
   }
}
