using System;
using Dorveren.BI.Repository.SsoApi;

namespace AlnoLix.LdapSsoProvider
{
   internal partial class LdapHelper
   {
      /// <summary>
      /// Creates a user or a group, as T asks, from what the directory returned.
      /// </summary>
      static T CreateSsoMember<T>(Guid providerType, string name, string description, string identifier) where T : SsoMember
      {
         SsoMember member;
         if (typeof(T) == typeof(SsoUser))
         {
            member = new SsoUser(providerType, name, description, identifier);
         }
         else
         {
            member = new SsoGroup(providerType, name, description, identifier);
         }
         return (T)member;
      }
   }
}
