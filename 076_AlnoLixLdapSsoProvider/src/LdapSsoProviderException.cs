/*
 * Defines the exception the LDAP provider throws when its settings fail. LdapExceptionType says
 * which setting a failed connection points at, so a caller can react to that setting instead of
 * parsing the message.
 */
using System;
using Dorveren.BI.Repository.SsoApi;

namespace AlnoLix.LdapSsoProvider
{
   /// <summary>
   /// Which setting of the provider a failed connection points at.
   /// </summary>
   public enum LdapExceptionType
   {
      General,
      AuthTypes,
      Credentials,
      RootDirectory,
      ServerAddress
   }

   [Serializable]
   public class LdapSsoProviderException : SsoProviderException
   {
      public LdapSsoProviderException(string message, LdapExceptionType type)
         : base(message)
      {
         Type = type;
      }

      protected LdapSsoProviderException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
         : base(info, context)
      {
      }

      /// <summary>
      /// Only the public constructor sets this value. The private setter keeps it fixed after the
      /// exception is built.
      /// </summary>
      public LdapExceptionType Type { get; private set; }
   }
}
