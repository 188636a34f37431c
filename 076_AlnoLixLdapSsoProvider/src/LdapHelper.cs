/*
 * Wraps System.DirectoryServices searches for an LDAP single-sign-on provider. It builds escaped
 * LDAP filters from configured query and attribute names, binds to the directory, and turns search
 * results into SsoUser and SsoGroup objects. Most lookups go through GetRootEntry, which binds
 * with the configured admin credentials and falls back to the helper user's distinguished name and
 * password. A subtree DirectorySearcher then runs through GetSearchResultCollection,
 * GetSearchResultOne or SearchMembers. MemberAttributes carries the user or group attribute names
 * and is rebuilt from the configuration on every UserAttributes or GroupAttributes access.
 * Membership queries combine an identifier search with further DN lookups, and failures end in log
 * entries, null or empty values, or SsoProviderException.
 */
using System;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Linq;
using System.Text;
using Dorveren.BI.Repository.SsoApi;
using Dorveren.BI.Repository.SsoProvider;

namespace AlnoLix.LdapSsoProvider
{
   internal partial class LdapHelper
   {
      /// <summary>
      /// Bundles the configured attribute names for one member kind, so the same filter and search
      /// code serves both users and groups. AllMembers holds the query that selects all members of
      /// that kind, and Membership names the attribute that links users and groups.
      /// </summary>
      internal class MemberAttributes
      {
         internal string AllMembers { get; private set; }
         internal string Membership { get; private set; }
         internal string Name { get; private set; }
         internal string Id { get; private set; }
         internal string Description { get; private set; }

         internal MemberAttributes(string allMembers, string membership, string name, string id, string description)
         {
            AllMembers = allMembers;
            Membership = membership;
            Name = name;
            Id = id;
            Description = description;
         }

         /// <summary>
         /// Group side: Membership is the members attribute, which GetGroupUsers and the FromGroups
         /// path of GetUserGroups work with.
         /// </summary>
         internal static MemberAttributes CreateGroupAttributes(LdapSsoProviderConfiguration configuration)
         {
            return new MemberAttributes(configuration.AllGroupsQuery, configuration.MembersAttr, configuration.GroupNameAttr,
                                        configuration.GroupIdAttr, configuration.GroupDescAttr);
         }

         /// <summary>
         /// User side: Membership is the member-of attribute, read directly by GetUserGroups when
         /// FromGroups is off.
         /// </summary>
         internal static MemberAttributes CreateUserAttributes(LdapSsoProviderConfiguration configuration)
         {
            return new MemberAttributes(configuration.AllUsersQuery, configuration.MemberOfAttr, configuration.UserNameAttr,
                                        configuration.UserIdAttr, configuration.UserDescAttr);
         }

         /// <summary>
         /// Attributes loaded by every search. AllMembers is left out because it is a filter
         /// fragment, not an attribute name. Results are read by attribute name, so the order has
         /// no effect.
         /// </summary>
         internal string[] PropertyList()
         {
            return new[] { Membership, Name, Id, Description };
         }
      }

      private static string ClassName { get { return typeof(LdapHelper).FullName; } }
      /// <summary>
      /// User name and password are used only by GetRootEntry, as a fallback bind after the admin
      /// credentials from the configuration fail.
      /// </summary>
      private readonly string _userName;
      private readonly string _password;
      private readonly LdapSsoProviderConfiguration _configuration;
      /// <summary>
      /// Stamped on every member created here and compared with the ProviderType of incoming
      /// members, so members from another provider are rejected.
      /// </summary>
      private readonly Guid _providerType;
      internal LdapHelper(string userName, string password, LdapSsoProviderConfiguration configuration, Guid providerType)
      {
         _userName = userName;
         _password = password;
         _configuration = configuration;
         _providerType = providerType;
      }

      /// <summary>
      /// Runs a subtree FindAll for the filter and loads only the MemberAttributes list. Paging
      /// settings from the configuration are applied only when ResultsPaging is on. When a search
      /// fails with paging on, it is retried after PageSize and SizeLimit are reset. Callers wrap
      /// the returned collection in a using block.
      /// </summary>
      internal SearchResultCollection GetSearchResultCollection(string filter, MemberAttributes attributes)
      {
         using (var rootEntry = GetRootEntry())
         {
            Log.Singleton.WriteDebug(LogId.FilterredUsers,
                                     string.Format("{0}.GetSearchResultCollection: Path:'{1}' Username:'{2}' AuthType:{3}",
                                                   ClassName, rootEntry.Path, rootEntry.Username,
                                                   rootEntry.AuthenticationType));

            using (var ds = new DirectorySearcher(rootEntry, filter, attributes.PropertyList()))
            {
               // Subtree scope finds members anywhere below the configured root, not just its
               // direct children.
               ds.SearchScope = SearchScope.Subtree;

               if (_configuration.ResultsPaging)
               {
                  ds.PageSize = _configuration.PageSize;
                  ds.SizeLimit = _configuration.SizeLimit;
               }

               SearchResultCollection result;
               try
               {
                  Log.Singleton.WriteDebug(LogId.FilterredUsers, string.Format("{0}.GetSearchResultCollection: FindAll: Filter:'{1}' Properties:'{2}' SearchScope:{3} PageSize:{4}, SizeLimit:{5}",
                                               ClassName, ds.Filter, ToList(ds.PropertiesToLoad), ds.SearchScope, ds.PageSize, ds.SizeLimit));
                  result = ds.FindAll();
               }
               catch (Exception ex)
               {
                  Log.Singleton.WriteDebug(LogId.FilterredUsers, string.Format("{0}.GetSearchResultCollection: FindAll failed:\n{1}", ClassName, ex));
                  if (_configuration.ResultsPaging)
                  {
                     Log.Singleton.WriteDebug(LogId.FilterredUsers, string.Format("{0}.GetSearchResultCollection: FindAll failed. Retry with page-size disabled", ClassName));
                     // PageSize zero turns paging off, and SizeLimit zero leaves the limit to the
                     // server.
                     ds.PageSize = 0;
                     ds.SizeLimit = 0;

                     try
                     {
                        result = ds.FindAll();
                     }
                     catch (Exception ex2)
                     {
                        Log.Singleton.WriteDebug(LogId.FilterredUsers, string.Format("{0}.GetSearchResultCollection: FindAll retry failed.\n{1}", ClassName, ex2));
                     }
                  }
                  result = ds.FindAll();
               }

               return result;
            }
         }
      }

      /// <summary>
      /// Filter for one user by the configured name attribute. GetUserFqn uses it to find the DN of
      /// the helper user when the admin bind fails.
      /// </summary>
      internal string GetUserNameFilter(string userName)
      {
         return GetNameFilter(userName, UserAttributes);
      }

      internal string GetGroupNameFilter(string groupName)
      {
         return GetNameFilter(groupName, GroupAttributes);
      }

      /// <summary>
      /// Combines the all-members query with an equality test on the name attribute. The query is
      /// wrapped in parentheses only when its first and last characters are not already "(" and
      /// ")". Example: query "objectClass=user", name attribute "cn" and name "a*b" give
      /// "(&amp;(objectClass=user)(cn=a\2ab))". A query already written as "(objectClass=user)"
      /// gives the same filter.
      /// </summary>
      static string GetNameFilter(string name, MemberAttributes attributes)
      {
         string filter;

         var queryName = attributes.AllMembers;
         // Plain escaping, so an asterisk in the name is matched literally, unlike in
         // SearchMembers.
         var escapedName = EscapeFilterValue(name);
         if (queryName.StartsWith("(") && queryName.EndsWith(")"))
         {
            filter = "(&" + queryName + "(" + attributes.Name + "=" + escapedName + "))";
         }
         else
         {
            filter = "(&(" + queryName + ")(" + attributes.Name + "=" + escapedName + "))";
         }
		 
         Log.Singleton.WriteDebug(LogId.InformationalFunction, "{0}.GetNameFilter: <filter:{1}>", typeof(LdapHelper).FullName, filter);
         return filter;
      }

      /// <summary>
      /// The all-members query as a part of a filter: a query that is not wrapped in parentheses
      /// gets them, as in GetNameFilter.
      /// </summary>
      static string WrapQuery(string query)
      {
         return query.StartsWith("(") && query.EndsWith(")") ? query : "(" + query + ")";
      }

      /// <summary>
      /// Replaces backslash, asterisk, parentheses and NUL with a backslash and two hex digits, so
      /// the value cannot change the filter's structure. Example: "a(b)" becomes "a\28b\29". Null
      /// and empty strings are returned unchanged.
      /// </summary>
      static string EscapeFilterValue(string value)
      {
         if (string.IsNullOrEmpty(value))
         {
            return value;
         }

         var builder = new StringBuilder();
         foreach (var c in value)
         {
            switch (c)
            {
               case '\\':
                  builder.Append("\\5c");
                  break;
               case '*':
                  builder.Append("\\2a");
                  break;
               case '(':
                  builder.Append("\\28");
                  break;
               case ')':
                  builder.Append("\\29");
                  break;
               case '\0':
                  builder.Append("\\00");
                  break;
               default:
                  builder.Append(c);
                  break;
            }
         }
         return builder.ToString();
      }

      /// <summary>
      /// Like EscapeFilterValue, but a backslash already followed by two hex digits is kept, so
      /// octet strings from ByteToOctetString pass through. With keepWildcards the asterisk stays a
      /// wildcard for pattern searches. Example: "\0a\ff" is unchanged, "a\b" becomes "a\5cb", and
      /// "jo*" gives "jo*" or "jo\2a".
      /// </summary>
      static string EscapeEncodedFilterValue(string value, bool keepWildcards)
      {
         if (string.IsNullOrEmpty(value))
         {
            return value;
         }

         var builder = new StringBuilder();
         for (var i = 0; i < value.Length; i++)
         {
            var c = value[i];
            switch (c)
            {
               case '\\':
                  // Both hex digits must lie inside the string, so a backslash in either of the
                  // last two positions is always escaped.
                  if (i + 2 < value.Length && Uri.IsHexDigit(value[i + 1]) && Uri.IsHexDigit(value[i + 2]))
                  {
                     builder.Append(c);
                  }
                  else
                  {
                     builder.Append("\\5c");
                  }
                  break;
               case '*':
                  builder.Append(keepWildcards ? "*" : "\\2a");
                  break;
               case '(':
                  builder.Append("\\28");
                  break;
               case ')':
                  builder.Append("\\29");
                  break;
               case '\0':
                  builder.Append("\\00");
                  break;
               default:
                  builder.Append(c);
                  break;
            }
         }
         return builder.ToString();
      }

      /// <summary>
      /// Returns the first value of the attribute as a string. The Contains check means a missing
      /// attribute quietly yields an empty string. A non-string value makes the cast throw, which
      /// is logged and also yields an empty string.
      /// </summary>
      internal static string GetDescriptionString(SearchResult sr, string attributeName)
      {
         var result = string.Empty;

         try
         {
            if (sr.Properties.Contains(attributeName))
            {
               var t = sr.Properties[attributeName][0];

               if (t != null)
               {
                  result = (string)t;
               }
            }
         }
         catch (Exception ex)
         {
            Log.Singleton.Write(ex);
         }

         return result;
      }

      /// <summary>
      /// Identifiers can be text or binary: a string is used as is, and a byte array becomes an
      /// escaped octet string that GetIdFilter accepts. There is no Contains check, so any failure,
      /// including a missing attribute, ends in the catch, is logged and yields an empty string.
      /// </summary>
      internal static string GetIdString(SearchResult sr, string attributeName)
      {
         var result = string.Empty;

         try
         {
            var t = sr.Properties[attributeName][0];

            if (t != null)
            {
               // Exact type test: only string and byte array are handled, and any other value type
               // fails the cast and is logged.
               if (t.GetType() == typeof(string))
               {
                  result = (string)t;
               }
               else
               {
                  result = ByteToOctetString((byte[])t);
               }
            }
         }
         catch (Exception ex)
         {
            Log.Singleton.Write(ex);
         }

         return result;
      }

      /// <summary>
      /// Pattern search with wildcards kept. Errors are swallowed, so the result is empty or
      /// partial rather than an exception.
      /// </summary>
      internal IEnumerable<SsoGroup> SearchGroups(string searchPattern)
      {
         return SearchMembers<SsoGroup>(searchPattern, GroupAttributes, GroupAttributes.AllMembers);
      }

      internal IEnumerable<SsoUser> SearchUsers(string searchPattern)
      {
         return SearchMembers<SsoUser>(searchPattern, UserAttributes, UserAttributes.AllMembers);
      }

      /// <summary>
      /// Loads every group, then, when context is given, keeps only the groups whose name equals it
      /// exactly, with ordinal, case-sensitive comparison. The Where runs lazily over the list that
      /// is already loaded.
      /// </summary>
      internal IEnumerable<SsoGroup> GetAllGroups(string context)
      {
         var groups = GetAllGroups();
         if (!string.IsNullOrEmpty(context))
         {
            return groups.Where(ssoUser => ssoUser.Name == context);
         }
         return groups;
      }

      internal IEnumerable<SsoUser> GetAllUsers()
      {
         return GetAll<SsoUser>(UserAttributes);
      }

      /// <summary>
      /// Same as the group overload: with a context, only users whose name matches it exactly are
      /// kept.
      /// </summary>
      internal IEnumerable<SsoUser> GetAllUsers(string context)
      {
         var users = GetAllUsers();
         if (!string.IsNullOrEmpty(context))
         {
            return users.Where(ssoUser => ssoUser.Name == context);
         }
         return users;
      }

      /// <summary>
      /// Resolves an identifier to the entry's DN by searching with the id filter and stripping the
      /// path prefix. Returns null when nothing matches or the lookup fails.
      /// </summary>
      internal string GetGroupFqn(string identifier)
      {
         return GetFqn(GetGroupIdFilter(identifier), GroupAttributes);
      }

      internal string GetUserFqn(string identifier)
      {
         return GetFqn(GetUserIdFilter(identifier), UserAttributes);
      }

      internal string GetUserIdFilter(string identifier)
      {
         return GetIdFilter(identifier, UserAttributes);
      }

      internal string GetGroupIdFilter(string identifier)
      {
         return GetIdFilter(identifier, GroupAttributes);
      }

      /// <summary>
      /// Same shape as GetNameFilter, but tests the Id attribute and keeps existing hex escapes, so
      /// a value produced by GetIdString round-trips. Example: bytes {0x0a, 0xff} read back as
      /// "\0a\ff", with id attribute "uid" and query "objectClass=user", give
      /// "(&amp;(objectClass=user)(uid=\0a\ff))". Wildcards are escaped, so an identifier always
      /// means one exact value.
      /// </summary>
      internal static string GetIdFilter(string identifier, MemberAttributes attributes)
      {
         string filter;

         var queryName = attributes.AllMembers;
         var escapedIdentifier = EscapeEncodedFilterValue(identifier, false);
         if (queryName.StartsWith("(") && queryName.EndsWith(")"))
         {
            filter = "(&" + queryName + "(" + attributes.Id + "=" + escapedIdentifier + "))";
         }
         else
         {
            filter = "(&(" + queryName + ")(" + attributes.Id + "=" + escapedIdentifier + "))";
         }

         Log.Singleton.WriteDebug(LogId.InformationalFunction, "{0}.GetGroupIdFilter: <filter:{1}>", typeof(LdapHelper).FullName, filter);
         return filter;
      }

      /// <summary>
      /// Returns the sorted group strings of a user. It returns null when the user is null, not
      /// found, or its groups cannot be read. The provider check and the uniqueness check throw
      /// inside the outer try, so callers receive them rewrapped as SsoProviderException with the
      /// LdapSsoProvider2 message. FromGroups picks the source: the user's own membership
      /// attribute, or a search for groups whose members attribute holds the user's DN.
      /// </summary>
      internal IEnumerable<string> GetUserGroups(SsoUser user)
      {
         Log.Singleton.WriteDebug(LogId.UserGroups, "{0}.GetUserGroups <User object:{1}>", ClassName, user);
         if (user == null)
            return null;


         Log.Singleton.WriteDebug(LogId.UserGroups, "{0}.GetUserGroups <User:{1},{2},{3},{4}>", ClassName, user.Name, user.Identifier, user.MemberType, user.ProviderType);

         try
         {
            if (user.ProviderType != _providerType)
            {
               Log.Singleton.WriteError(LogId.UserGroups,
                                        "{0}.GetUserGroups: InvalidProviderTypeException <User.ProviderType:{1}>, <(this).ProviderType:{2}>",
                                        ClassName, user.ProviderType, _providerType);
               throw new SsoProviderException("InvalidProviderTypeException");
            }

            var filter = GetUserIdFilter(user.Identifier);
            using (var result = GetSearchResultCollection(filter, UserAttributes))
            {

            // The identifier must match exactly one entry; otherwise result[0] would be an
            // arbitrary pick.
            if (result.Count > 1)
            {
               Log.Singleton.WriteError(LogId.UserGroups,
                                        "{0}.GetUserGroups: LdapSsoProviderIdentifierIsNotUniqueException <User.Name:{1}>, <User.Identifier:{2}>",
                                        ClassName, user.Name, user.Identifier);
               var msg = Strings.LdapSsoProvider1;
               var args = new[] { user.Identifier, user.Name };
               throw new SsoProviderException(msg, args);
            }

            if (result.Count == 0)
            {
               return null;
            }

            try
            {
               System.Collections.IEnumerable items;
               // This branch returns the values as stored in the user's membership attribute. The
               // other branch returns the name attribute of each matching group.
               if (_configuration.FromGroups == false)
               {
                  items = result[0].Properties[UserAttributes.Membership];
               }
               else
               {
                  Log.Singleton.WriteDebug(LogId.UserGroups,
                                           "{0}.GetUserGroups: Getting user-groups from groups.  <User.Name:{1}>, <User.Identifier:{2}>",
                                           ClassName, user.Name, user.Identifier);
                  // A second lookup is needed because group member values are compared with the
                  // user's DN, not its identifier. The DN is escaped so parentheses or backslashes
                  // in it keep the filter intact. Example: query "objectClass=group", members
                  // attribute "member" and DN "CN=A,DC=B" give
                  // "(&(objectClass=group)(member=CN=A,DC=B))".
                  var userFqn = GetUserFqn(user.Identifier);
                  filter = string.Format("(&{0}({1}={2}))", WrapQuery(GroupAttributes.AllMembers), GroupAttributes.Membership, EscapeFilterValue(userFqn));
                  Log.Singleton.WriteDebug(LogId.UserGroups, "{0}.GetUserGroups: Filter: <{1}>", ClassName, filter);
                  var names = new List<string>();
                  using (var results = GetSearchResultCollection(filter, GroupAttributes))
                  foreach (SearchResult r in results)
                  {
                     names.AddRange(r.Properties[GroupAttributes.Name].Cast<string>());
                  }
                  items = names;
               }

               // The cast expects every value to be a string. Anything else throws and is handled
               // by the catch below, which gives null.
               var Groups = items.Cast<string>().ToArray();
               Array.Sort(Groups);
               return Groups;
            }
            catch (Exception ex)
            {
               // Errors while collecting groups are logged only at debug level and lead to a null
               // result rather than an exception.
               Log.Singleton.WriteDebug(LogId.UserGroups, "{0}.GetUserGroups: handled exception <ex:{1}>", ClassName, ex);
            }
            return null;
            }
         }
         catch (Exception ex)
         {
            Log.Singleton.Write(ex);
            var msg = Strings.LdapSsoProvider2;
            var args = new[] { user.Name };
            throw new SsoProviderException(ex, msg, args);
         }
      }

      /// <summary>
      /// Lists the users of a group, ordered by member DN. When ShowUsersOfGroup is off it returns
      /// an empty list, even before the null-group check. Otherwise a null group or an unknown
      /// identifier gives null. The provider and uniqueness checks are rewrapped by the outer catch
      /// with the LdapSsoProvider3 message.
      /// </summary>
      internal List<SsoUser> GetGroupUsers(SsoGroup group)
      {
         Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetGroupUsers <Group object:{1}>", ClassName, group);

         if (group != null)
         {
            Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetGroupUsers <Group:{1},{2},{3},{4}>", ClassName, group.Name, group.Identifier, group.MemberType, group.ProviderType);
         }

         if (_configuration.ShowUsersOfGroup == false)
         {
            Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetGroupUsers : not functional", ClassName);
            return new List<SsoUser>();
         }

         if (group == null)
         {
            return null;
         }

         try
         {
            if (group.ProviderType != _providerType)
            {
               Log.Singleton.WriteError(LogId.FilterredUsers,
                                        "{0}.GetGroupUsers: InvalidProviderTypeException <Group.ProviderType:{1}>, <(this).ProviderType:{2}>",
                                        ClassName, group.ProviderType, _providerType);
               throw new SsoProviderException("InvalidProviderTypeException");
            }

            var filter = GetGroupIdFilter(group.Identifier);
            using (var result = GetSearchResultCollection(filter, GroupAttributes))
            {
            if (result.Count > 1)
            {
               Log.Singleton.WriteError(LogId.FilterredUsers,
                                        "{0}.GetGroupUsers: LdapSsoProviderIdentifierIsNotUniqueException <Group.Name:{1}>, <Group.Identifier:{2}>",
                                        ClassName, group.Name, group.Identifier);
               var msg = Strings.LdapSsoProvider1;
               var args = new[] { group.Identifier, group.Name };
               throw new SsoProviderException(msg, args);
            }

            if (result.Count == 0)
            {
               return null;
            }

            var users = new SortedList<string, SsoUser>();
            try
            {
               // Every user is loaded once. For each member value, the users are scanned and each
               // user's DN is looked up with its own bind and search. A group of m members checked
               // against n users can therefore take up to m × n directory lookups.
               var groupUsers = GetAllUsers();

               foreach (var member in result[0].Properties[GroupAttributes.Membership].Cast<string>())
               {
                  foreach (var groupUser in groupUsers)
                  {
                     String userFQN = GetUserFqn(groupUser.Identifier);
                     // Exact, case-sensitive comparison of the stored member value with the
                     // computed DN. The first matching user is taken and the scan stops.
                     if (member.Equals(userFQN))
                     {
                        // SortedList keys must be unique. A member value seen twice throws, the
                        // catch below logs it, and the users added so far are returned.
                        users.Add(member, groupUser);
                        Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetGroupUsers <result:{1},{2},{3},{4}>", ClassName, groupUser.Name, groupUser.Identifier, groupUser.MemberType, groupUser.ProviderType);
                        break;
                     }
                  }

               }
            }
            catch (Exception ex)
            {
               Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetGroupUsers: handled exception <ex:{1}>", ClassName, ex);
            }

            // Values come out in key order, so the list is sorted by member DN.
            return users.Select(user => user.Value).ToList();
            }
         }
         catch (Exception ex)
         {
            Log.Singleton.Write(ex);
            var msg = Strings.LdapSsoProvider3;
            var args = new[] { group.Name };
            throw new SsoProviderException(ex, msg, args);
         }
      }

      /// <summary>
      /// Looks up one user or group, by name when a name is given and by identifier otherwise. The
      /// returned member takes its name, description and identifier from the directory entry, not
      /// from the arguments. Returns null when nothing matches or the search fails, since
      /// GetSearchResultOne swallows search errors.
      /// </summary>
      internal SsoMember GetMember(SsoMemberType type, string name, string identifier)
      {
         string filter;
         // Every type other than User is searched and built as a group.
         var attributes = (type == SsoMemberType.User) ? UserAttributes : GroupAttributes;
         if (!string.IsNullOrEmpty(name))
         {
            filter = GetNameFilter(name, attributes);
         }
         else
         {
            filter = GetIdFilter(identifier, attributes);
         }

         var result = GetSearchResultOne(filter, attributes, GetRootEntry());

         SsoMember member = null;
         if (result != null)
         {
            name = GetNameString(result, attributes.Name);
            var description = GetDescriptionString(result, attributes.Description);
            identifier = GetIdString(result, attributes.Id);
            if (type == SsoMemberType.User)
            {
               member = new SsoUser(_providerType, name, description, identifier);
            }
            else
            {
               member = new SsoGroup(_providerType, name, description, identifier);
            }
         }

         return member;
      }

      /// <summary>
      /// Forces a bind by reading NativeObject. Returns true when that succeeds and false for
      /// exceptions that are not COM errors. A COMException never returns false: it becomes an
      /// LdapSsoProviderException, whose LdapExceptionType comes from the auth-type check and then
      /// from the error code.
      /// </summary>
      internal static bool IsConnectionPossible(DirectoryEntry rootEntry)
      {
         try
         {
            return rootEntry.NativeObject != null;
         }
         catch (System.Runtime.InteropServices.COMException cex)
         {
            Log.Singleton.WriteDebug(LogId.FilterredUsers,
                                     "{0}.IsConnectionPossible: Connection not possible using: address:'{1}', username:'{2}', auth-types:{3}",
                                     typeof (LdapHelper).FullName, 
                                     rootEntry.Path, 
                                     rootEntry.Username,
                                     rootEntry.AuthenticationType);

            // If the same entry binds with no authentication flags at all, the configured flags
            // are reported as the cause, and the error code is not looked at.
            if (NoAuthTypesValid(rootEntry))
            {
                throw new LdapSsoProviderException(Strings.SettingsErrorInvalidAuthTypes, LdapExceptionType.AuthTypes);
			}

            // Codes not listed here give the General type. Exceptions thrown in this catch leave
            // the method, because the sibling catch below does not handle them.
            switch (cex.ErrorCode)
            {
               case -2147023570:
                  throw new LdapSsoProviderException(Strings.SettingsErrorInvalidCredentials, LdapExceptionType.Credentials);
               case -2147016656:
                  throw new LdapSsoProviderException(Strings.SettingsErrorInvalidRootDirectory, LdapExceptionType.RootDirectory);
               case -2147016646:
                  throw new LdapSsoProviderException(Strings.SettingsErrorInvalidServerAddress, LdapExceptionType.ServerAddress);
				default:
					throw new LdapSsoProviderException(Strings.SettingsErrorUnknown, LdapExceptionType.General);
            }
         }
         catch (Exception)
         {
            Log.Singleton.WriteDebug(LogId.FilterredUsers,
                                     "{0}.IsConnectionPossible: Connection not possible using: address:'{1}', username:'{2}', auth-types:{3}",
                                     typeof(LdapHelper).FullName,
                                     rootEntry.Path,
                                     rootEntry.Username,
                                     rootEntry.AuthenticationType);
         }
         return false;
      }


      /// <summary>
      /// Rebinds the given entry with AuthenticationTypes.None and returns true when that bind
      /// succeeds. The original flags are restored in finally, so the caller's entry keeps its
      /// configured flags even when the bind throws.
      /// </summary>
      static bool NoAuthTypesValid(DirectoryEntry rootEntry)
      {

		  var origAuthType = rootEntry.AuthenticationType;
		  rootEntry.AuthenticationType = AuthenticationTypes.None;
		  try
		  {
			  return (rootEntry.NativeObject != null);
		  }
		  catch
		  {
			  return false;
		  }
		  finally
		  {
			  rootEntry.AuthenticationType = origAuthType;
		  }
      }

      /// <summary>
      /// Finds the DN of the named user through an entry created without explicit credentials and
      /// with the given flags. Any failure, bind errors included, gives null, which GetRootEntry
      /// treats as having no fallback.
      /// </summary>
      string GetUserFqn(string address, string userName, AuthenticationTypes authTypes, MemberAttributes userAttributes)
      {
         try
         {
            using (var rootEntry = new DirectoryEntry(address, null, null, authTypes))
            {
               var filter = GetUserNameFilter(userName);
               return GetFqn(rootEntry, filter, userAttributes);
            }
         }
         catch (Exception)
         {
            return null;
         }
      }

      /// <summary>
      /// Writes each byte as a backslash and two lowercase hex digits, the form LDAP filters accept
      /// for binary values. Example: bytes {0x0a, 0xff} become "\0a\ff". An empty array gives an
      /// empty string.
      /// </summary>
      static string ByteToOctetString(byte[] bytearray)
      {
         var result = new StringBuilder();
         foreach (var c in bytearray)
         {
            result.AppendFormat("\\{0:x2}", c);
         }
         return result.ToString();
      }

      /// <summary>
      /// Subtree FindOne without paging. FindOne gives null when nothing matches, and any exception
      /// is logged at debug level and also gives null, so callers cannot tell a failed search from
      /// no match.
      /// </summary>
      static SearchResult GetSearchResultOne(string filter, MemberAttributes attributes, DirectoryEntry rootEntry)
      {
         SearchResult result = null;

         Log.Singleton.WriteDebug(LogId.FilterredUsers,
                                  string.Format("{0}.GetSearchResultOne: Path:'{1}' Username:'{2}' AuthType:{3}",
                                                ClassName, rootEntry.Path, rootEntry.Username,
                                                rootEntry.AuthenticationType));

         using (var ds = new DirectorySearcher(rootEntry, filter, attributes.PropertyList()))
         {
            ds.SearchScope = SearchScope.Subtree;

            try
            {
               Log.Singleton.WriteDebug(LogId.FilterredUsers,
                                        string.Format("{0}.GetSearchResultOne: FindOne: Filter:'{1}' Properties:'{2}' SearchScope:{3} PageSize:{4}, SizeLimit:{5}",
                                                      ClassName, ds.Filter, ToList(ds.PropertiesToLoad), ds.SearchScope, ds.PageSize, ds.SizeLimit));
               result = ds.FindOne();
            }
            catch (Exception ex)
            {
               Log.Singleton.WriteDebug(LogId.FilterredUsers,
                                        string.Format("{0}.GetSearchResultOne: FindOne failed:\n{1}",
                                                      ClassName, ex));
            }
         }

         return result;
      }

      static string RemoveProtocolAndServernameFromPath(string path)
      {
         var last = path.LastIndexOf("/", path.Length - 1, path.Length);
         return path.Substring(last + 1, path.Length - last - 1);
      }

      /// <summary>
      /// Builds the entry used for searches. It first binds with the admin credentials from the
      /// configuration. If that fails, it looks up the helper user's DN and tries that DN with the
      /// stored password, keeping the new entry only when it binds. If both fail, the first test's
      /// exception is rethrown when there was one; if the first test only returned false, the
      /// unbound admin entry is returned.
      /// </summary>
      DirectoryEntry GetRootEntry(AuthenticationTypes authTypes)
      {
         var address = _configuration.GetAddress();
         var rootEntry = new DirectoryEntry(address, _configuration.AdminUserName, _configuration.AdminPassword, authTypes);

         var isConnectionPossible = false;
         Exception connectionTestException = null;
         try
         {
            isConnectionPossible = IsConnectionPossible(rootEntry);
         }
         catch (Exception ex)
         {
            connectionTestException = ex;
         }

         if (isConnectionPossible == false)
         {
            // This lookup binds without explicit credentials, so the fallback works only where the
            // directory allows that search.
            var userFqn = GetUserFqn(address, _userName, authTypes, MemberAttributes.CreateUserAttributes(_configuration));
            if (!string.IsNullOrEmpty(userFqn))
            {
               Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetRootEntry: trying create root-entry using user-fqn:{1}",
                                        typeof(LdapHelper).FullName, userFqn);
               var testRootEntry = new DirectoryEntry(address, userFqn, _password, authTypes);
               try
               {
                  // An exception from the fallback test is swallowed, so the outcome of the first
                  // test decides what happens next.
                  isConnectionPossible = IsConnectionPossible(testRootEntry);
                  if (isConnectionPossible)
                  {
                     rootEntry = testRootEntry;
                  }
               }
               catch (Exception)
               {
               }
            }
         }

         if (isConnectionPossible == false)
         {
            if (connectionTestException != null)
            {
               throw connectionTestException;
            }
         }

         return rootEntry;
      }

      /// <summary>
      /// Returns null when nothing matches or anything fails. The entry is not disposed here; the
      /// caller owns it.
      /// </summary>
      static string GetFqn(DirectoryEntry rootEntry, string filter, MemberAttributes attributes)
      {
         string fqn = null;

         try
         {
            var result = GetSearchResultOne(filter, attributes, rootEntry);
            if (result != null)
            {
               fqn = RemoveProtocolAndServernameFromPath(result.Path);
            }
         }
         catch (Exception)
         {
         }

         return fqn;
      }

      /// <summary>
      /// Builds a pattern filter that tests the name or the identifier attribute, together with the
      /// all-members query, and appends one member per hit to the given list. Example: name "cn",
      /// id "uid", pattern "jo*" and query "objectClass=user" give
      /// "(&amp;(|(cn=jo*)(uid=jo*))(objectClass=user))". Members added before an exception stay in
      /// the list.
      /// </summary>
      void SearchMembers<T>(MemberAttributes attributes, string searchPattern, string allMembers, List<T> members) where T : SsoMember
      {
         string filter;
         var escapedPattern = EscapeEncodedFilterValue(searchPattern, true);
         allMembers = WrapQuery(allMembers);
         // When name and id are the same attribute, ignoring case, a single test is used instead
         // of the OR.
         if (string.Compare(attributes.Name, attributes.Id, true) != 0)
         {
            filter = string.Format("(&(|({0}={2})({1}={2})){3})", attributes.Name, attributes.Id, escapedPattern, allMembers);
         }
         else
         {
            filter = string.Format("(&({0}={1}){2})", attributes.Id, escapedPattern, allMembers);
         }
         Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.ILdapSearch.SearchMembers <filter:{1}>", ClassName, filter);

         using (var rootEntry = GetRootEntry())
         {
            using (var ds = new DirectorySearcher(rootEntry, filter, attributes.PropertyList()))
            {
               ds.SearchScope = SearchScope.Subtree;
               // Page size is fixed at 1000 here, independent of the ResultsPaging settings.
               ds.PageSize = 1000;
               using (var results = ds.FindAll())
               {
                  foreach (SearchResult r in results)
                  {
                     var name = GetNameString(r, attributes.Name);
                     var description = GetDescriptionString(r, attributes.Description);
                     var id = GetIdString(r, attributes.Id);
                     var sr = CreateSsoMember<T>(_providerType, name, description, id);
                     Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.ILdapSearch.SearchMembers <result:{1},{2},{3},{4}>", ClassName, sr.Name, sr.Identifier, sr.MemberType, sr.ProviderType);
                     members.Add(sr);
                  }
               }
            }
         }
      }

      /// <summary>
      /// Like GetDescriptionString but without the Contains check, so a missing name attribute is
      /// logged and gives an empty string.
      /// </summary>
      static string GetNameString(SearchResult sr, string attributeName)
      {
         string result = String.Empty;

         try
         {
            var t = sr.Properties[attributeName][0];

            if (t != null)
            {
               result = (string)t;
            }
         }
         catch (Exception ex)
         {
            Log.Singleton.Write(ex);
         }

         return result;
      }

      /// <summary>
      /// Opens a root entry just for this lookup and disposes it afterwards. Bind errors from
      /// GetRootEntry are not caught here.
      /// </summary>
      string GetFqn(string filter, MemberAttributes attributes)
      {
         using (var rootEntry = GetRootEntry())
         {
            return GetFqn(rootEntry, filter, attributes);
         }
      }

      /// <summary>
      /// Wraps the list-filling overload so a search error is logged and the members found so far
      /// are returned instead of an exception.
      /// </summary>
      IEnumerable<T> SearchMembers<T>(string searchPattern, MemberAttributes attributes, string allMembers) where T : SsoMember
      {
         var members = new List<T>();

         try
         {
            SearchMembers(attributes, searchPattern, allMembers, members);
         }
         catch (Exception ex)
         {
            Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.SearchMembers: Failed to search members. Exception follows:", ClassName);
            Log.Singleton.Write(ex);
         }
         return members;
      }

      /// <summary>
      /// Each call recomputes the flags from the configuration and opens a fresh entry, which the
      /// caller must dispose.
      /// </summary>
      private DirectoryEntry GetRootEntry()
      {
         var authTypes = GetAuthTypes();
         return GetRootEntry(authTypes);
      }

      /// <summary>
      /// Maps the configuration switches to AuthenticationTypes flags. None overrides all other
      /// switches, and Signing and Sealing count only together with Secure. Example: Secure,
      /// Signing and Ssl give Secure | Signing | Encryption, while Sealing alone gives None.
      /// </summary>
      private AuthenticationTypes GetAuthTypes()
      {
         var authTypes = AuthenticationTypes.None;
         if (_configuration.None)
         {
            return authTypes;
         }


         if (_configuration.Secure)
         {
            authTypes |= AuthenticationTypes.Secure;
            if (_configuration.Signing)
            {
               authTypes |= AuthenticationTypes.Signing;
            }
            if (_configuration.Sealing)
            {
               authTypes |= AuthenticationTypes.Sealing;
            }
         }

         if (_configuration.Ssl)
         {
            authTypes |= AuthenticationTypes.Encryption;
         }

         if (_configuration.ReadOnlyServer)
         {
            authTypes |= AuthenticationTypes.ReadonlyServer;
         }

         if (_configuration.Anonymous)
         {
            authTypes |= AuthenticationTypes.Anonymous;
         }

         if (_configuration.FastBind)
         {
            authTypes |= AuthenticationTypes.FastBind;
         }

         if (_configuration.Delegation)
         {
            authTypes |= AuthenticationTypes.Delegation;
         }

         if (_configuration.ServerBind)
         {
            authTypes |= AuthenticationTypes.ServerBind;
         }

         return authTypes;
      }

      IEnumerable<SsoGroup> GetAllGroups()
      {
         return GetAll<SsoGroup>(GroupAttributes);
      }

      /// <summary>
      /// Runs the all-members query as the filter and turns each hit into a member. Unlike
      /// SearchMembers, errors are logged and rethrown, so GetAllUsers and GetAllGroups either
      /// return every hit or fail.
      /// </summary>
      IEnumerable<T> GetAll<T>(MemberAttributes attributes) where T : SsoMember
      {
         var allMembers = new List<T>();

         try
         {
            using (SearchResultCollection result = GetSearchResultCollection(attributes.AllMembers, attributes))
            {
               foreach (SearchResult r in result)
               {
                  string name = GetNameString(r, attributes.Name);
                  string desc = GetDescriptionString(r, attributes.Description);
                  string id = GetIdString(r, attributes.Id);
                  var sm = CreateSsoMember<T>(_providerType, name, desc, id);
                  allMembers.Add(sm);
                  Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetAll <result:{1},{2},{3},{4}>", ClassName, sm.Name, sm.Identifier, sm.MemberType, sm.ProviderType);
               }
            }
         }
         catch (Exception ex)
         {
            Log.Singleton.Write(ex);
            throw;
         }

         Log.Singleton.WriteDebug(LogId.FilterredUsers, "{0}.GetAll: total of {1} {2}s found", ClassName, allMembers.Count, typeof(T).Name);
         return allMembers;
      }

      /// <summary>
      /// A new MemberAttributes is built from the configuration values on every access.
      /// </summary>
      MemberAttributes UserAttributes { get { return MemberAttributes.CreateUserAttributes(_configuration); } }
      MemberAttributes GroupAttributes { get { return MemberAttributes.CreateGroupAttributes(_configuration); } }

      /// <summary>
      /// Joins the property names with commas for logging. The trailing comma is removed, and an
      /// empty collection gives an empty string.
      /// </summary>
      static string ToList(System.Collections.Specialized.StringCollection items)
      {
         var builder = new StringBuilder();

         foreach (var c in items)
         {
            builder.Append(c);
            builder.Append(",");
         }

         if (builder.Length > 0)
         {
            builder.Remove(builder.Length - 1, 1);
         }

         return builder.ToString();
      }
   }
}
