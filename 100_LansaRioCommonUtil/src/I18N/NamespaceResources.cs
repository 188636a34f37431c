using System;
using System.Collections;
using System.Resources;
using System.Globalization;
using System.Threading;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.I18N
{
	/// <summary>
	/// Static methods to facilitate retrieving internationalized resources in the current namespace for the currently
	/// selected culture. Just call <code>NamespaceResources.GetText(type, key, defaultValue)</code> to retrieve the ResXResource
	/// in the namespace of that type for the current culture that has resource key 'key'. This class only works with
	/// <code>ResXResourceManager</code>s, i.e. the message strings are stored in the Messages.resx files in each namespace.
	/// </summary>
	public class NamespaceResources
	{
		private static readonly ISSLog log = new SSLog(typeof (NamespaceResources));
		/// <summary>
		/// Holds one ResourceManager per type and grows for each distinct type asked for. All
		/// access goes through locker.
		/// </summary>
		private static Hashtable _rmPerType = new Hashtable();

		// Used for synchronizing threads to ensure updates are atomic.
		private static object locker = new Object();

		public static string GetText(Type type, string resourceKey)
		{
			return GetText(type, resourceKey, null, Thread.CurrentThread.CurrentUICulture);
		}

		public static string GetText(Type type, string resourceKey, string defaultValue)
		{
			return GetText(type, resourceKey, defaultValue, Thread.CurrentThread.CurrentUICulture);
		}

		public static string GetText(Type type, string resourceKey, string defaultValue, CultureInfo culture)
		{
			NullArgumentException.Check("type", type);
			ResourceManager rm = GetResourceManager(type);
			if (rm != null)
			{
				string resValue = null;
				// The resource key is the simple type name, a dot, then resourceKey. For example
				// type Foo with key "Title" looks up "Foo.Title".
				string Key = type.Name + "." + resourceKey;

				try
				{
					resValue = rm.GetString(Key, culture);
				}
				catch (MissingManifestResourceException)
				{
				}

				// If the dotted key is missing, the key is retried with an underscore, for example
				// "Foo_Title". A missing resource file gives null, not an exception.
				if (resValue == null)
				{
					// use "_" instead of "." still not found, then try to fetch from resx
					// (type is an exception class and resourceKey is the exception localisation key)
					Key = type.Name + "_" + resourceKey;

					try
					{
						resValue = rm.GetString(Key, culture);
					}
					catch (MissingManifestResourceException)
					{
					}
				}

				// Only values that are found get escape decoding. The defaultValue is returned
				// exactly as passed.
				return resValue == null ? defaultValue : StringUtil.DecodeEscapeCharacters(resValue);
			}

			return defaultValue;
		}

		public static object GetObject(Type type, string resourceKey)
		{
			return GetObject(type, resourceKey, Thread.CurrentThread.CurrentUICulture);
		}

		public static object GetObject(Type type, string resourceKey, CultureInfo culture)
		{
			NullArgumentException.Check("type", type);
			ResourceManager rm = GetResourceManager(type);
			object resValue = null;

			if (rm != null)
			{
				try
				{
					resValue = rm.GetObject(type.Name + "." + resourceKey, culture);
				}
				catch (MissingManifestResourceException)
				{
				}

				if (resValue == null)
				{
					try
					{
						resValue = rm.GetObject(type.Name + "_" + resourceKey, culture);
					}
					catch (MissingManifestResourceException)
					{
					}
				}
			}

			return resValue;
		}

		private static ResourceManager GetResourceManager(Type type)
		{
			ResourceManager rm = null;
			lock (locker)
			{
				if (_rmPerType.ContainsKey(type))
				{
					rm = (ResourceManager) _rmPerType[type];
				}
				else
				{
					// Resources are read from "<namespace>.Messages" in the type's own assembly,
					// so all types in one namespace share one resx.
					rm = new ResourceManager(type.Namespace + ".Messages", type.Assembly);
					_rmPerType.Add(type, rm);
				}
			}

			return rm;
		}

		private NamespaceResources()
		{
		} // prevent instantiation
	}
}
