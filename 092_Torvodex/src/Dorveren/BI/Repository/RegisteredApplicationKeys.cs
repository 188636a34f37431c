/*
 * Computes one key string per application name once, when the class is first used, and exposes it
 * through a property only this class sets.
 */
using System.Security.Cryptography;
using System.Text;

namespace Dorveren.BI.Repository
{
	static class RegisteredApplicationKeys
	{
		public static string RepositoryAdministration { get; private set; }
		public static string OlapServer { get; private set; }
		public static string Designer { get; private set; }
		public static string ApplicationStudio { get; private set; }
		public static string OfficePlus { get; private set; }
		public static string Consolidation { get; private set; }

		static RegisteredApplicationKeys ()
		{
			RepositoryAdministration = GetKey ( "RepositoryAdministration" );
			OlapServer = GetKey ( "OlapServer" );
			Designer = GetKey ( "Designer" );
			ApplicationStudio = GetKey ( "ApplicationStudio" );
			OfficePlus = GetKey ( "OfficePlus" );
			Consolidation = GetKey ( "Consolidation" );
		}

		private static string GetKey ( string appName )
		{
			// The key is the SHA-512 hash of the name placed in a fixed format, with the raw hash
			// bytes read back as UTF-8 text rather than hex.
			string val = string.Format ( "#1${0}$#", appName );
			byte[] buf = new SHA512Managed ().ComputeHash ( Encoding.UTF8.GetBytes ( val ) );
			return Encoding.UTF8.GetString ( buf );
		}
	}
}
