/*
 * Sends the LDAP provider's log entries to the program-wide LOG through one shared Log instance.
 * Debug entries carry their LogId as its integer number. Message templates are filled with
 * string.Format before they are handed over, and exceptions are passed through unchanged. Strings
 * holds the provider's message templates and setting errors; the numbered templates take {0} and
 * {1} placeholders to fill through Format.
 */
using System;
using AlnoLix.Tools.Log;

namespace AlnoLix.LdapSsoProvider
{
   /// <summary>
   /// Log IDs of the LDAP provider.
   /// </summary>
   internal enum LogId
   {
      /// <summary>
      /// WriteDebug casts the ID to int, so LOG receives these numbers unchanged, starting at 3100.
      /// </summary>
      InformationalFunction = 3100,
      FilterredUsers = 3101,
      UserGroups = 3102
   }

   /// <summary>
   /// The provider's log: its entries go to the program's log (LOG) under the provider's IDs.
   /// </summary>
   internal class Log
   {
      /// <summary>
      /// Built once when the class is initialised. Singleton returns this same instance, so every
      /// caller writes through one object.
      /// </summary>
      private static readonly Log _singleton = new Log();

      internal static Log Singleton
      {
         get { return _singleton; }
      }

      internal void WriteDebug(LogId id, string text)
      {
         LOG.WriteDebug((int)id, text);
      }

      /// <summary>
      /// string.Format throws FormatException when the template asks for more arguments than args
      /// supplies, for example Format("{0} {1}", "a").
      /// </summary>
      internal void WriteDebug(LogId id, string format, params object[] args)
      {
         LOG.WriteDebug((int)id, string.Format(format, args));
      }

      internal void WriteError(LogId id, string format, params object[] args)
      {
         LOG.WriteError(string.Format(format, args));
      }

      internal void Write(Exception exception)
      {
         LOG.WriteError(exception);
      }
   }

   /// <summary>
   /// Texts of the LDAP provider.
   /// </summary>
   internal static class Strings
   {
      internal const string LdapSsoProvider1 = "The identifier '{0}' of '{1}' is not unique in the directory.";
      internal const string LdapSsoProvider2 = "The groups of user '{0}' could not be read from the directory.";
      internal const string LdapSsoProvider3 = "The users of group '{0}' could not be read from the directory.";
      internal const string SettingsErrorInvalidAuthTypes = "The directory accepts none of the selected authentication types.";
      internal const string SettingsErrorInvalidCredentials = "The user name or password is not accepted by the directory.";
      internal const string SettingsErrorInvalidRootDirectory = "The root directory does not exist.";
      internal const string SettingsErrorInvalidServerAddress = "The directory server can't be reached.";
      internal const string SettingsErrorUnknown = "The directory can't be used with these settings.";
   }
}
