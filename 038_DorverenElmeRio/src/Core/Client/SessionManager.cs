/*
 * Keeps per-id key/value settings in the site-wide isolated storage, with each id mapped to its
 * own dictionary stored under a prefixed key, which getCurrentDictionary creates and saves on
 * first access. Add and Get both go through that helper. Add saves the settings after every write
 * so the value persists.
 */
using System;
using System.Collections.Generic;
using System.IO.IsolatedStorage;

namespace Dorveren.ElmeRio.Core.Client
{
	public static class SessionManager
	{
		private static String identificationPrefix = "ELMERIO_SILVERLIGHT_";

		public static void RegisterId (String uniqueId)
		{
		}

		public static void Add (String uniqueId, String key, String value)
		{
			IDictionary<String, Object> dictionary = getCurrentDictionary (uniqueId);

			// Removing first lets Add overwrite an existing key, because Dictionary.Add throws on
			// a duplicate key.
			if (dictionary.ContainsKey (key))
			{
				dictionary.Remove (key);
			}

			dictionary.Add (key, value);

			IsolatedStorageSettings settings = IsolatedStorageSettings.SiteSettings;

			settings.Save ();
		}

		public static Object Get (String uniqueId, String key)
		{
			IDictionary<String,Object> dictionary = getCurrentDictionary (uniqueId);

			if (dictionary.ContainsKey (key))
			{
				return dictionary [key];
			}

			return null;
		}

		private static IDictionary<String,Object> getCurrentDictionary (String uniqueId)
		{
			// For example, id "42" is stored under "ELMERIO_SILVERLIGHT_42".
			uniqueId = identificationPrefix + uniqueId;
			IsolatedStorageSettings settings = IsolatedStorageSettings.SiteSettings;
			if (settings.Contains (uniqueId))
			{
				return (IDictionary<String,Object>) settings [uniqueId];
			}
			else
			{
				IDictionary<String,Object> dictionary = new Dictionary<String, Object> ();
				settings.Add (uniqueId, dictionary);
				settings.Save ();
				return dictionary;
			}
		}
	}
}
