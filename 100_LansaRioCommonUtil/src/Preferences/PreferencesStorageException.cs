/*
 * Declares a serializable exception deriving from ApplicationException, whose constructors add
 * nothing and only forward a message, a cause or serialized data to the base class.
 */
using System;

namespace LansaRio.Common.Util.Preferences
{
	[Serializable]
	public class PreferencesStorageException:System.ApplicationException
	{
		private const string __SSRES__USER = "TODO: NEED TO ADD EXCEPTION RESOURCE MESSAGE";
		public PreferencesStorageException()
		{
		}
		
		public PreferencesStorageException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Keeps the causing exception as InnerException, so its stack trace is not lost.
		/// </summary>
		public PreferencesStorageException(string message, Exception inner) 
			: base(message, inner)
		{
		}

		/// <summary>
		/// The runtime serializer calls this to rebuild the exception from stored data.
		/// </summary>
		public PreferencesStorageException( System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context ) : base (info, context)
		{
		}
	}
}
