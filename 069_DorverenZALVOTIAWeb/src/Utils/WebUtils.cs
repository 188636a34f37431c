using System;
using System.Collections.Generic;
using System.Resources;
using System.Threading;
using Dorveren.ZALVOTIA.SharePoint.Publish;

namespace Dorveren.ZALVOTIA.Web.Utils {

	/// <summary>
	/// Helpers of the pages and handlers: the texts of each page or control (Resources/TypeName.resx),
	/// request flags, publish options and file extensions.
	/// </summary>
	public static class WebUtils {

		private static readonly Dictionary<Type, ResourceManager> s_resources = new Dictionary<Type, ResourceManager>();

		/// <summary>
		/// The text under key in the resources named after the type, in the thread's UI culture.
		/// </summary>
		public static string GetLocalisedValue(Type type, string key) {
			ResourceManager resources;
			lock (s_resources) {
				if (!s_resources.TryGetValue(type, out resources)) {
					resources = new ResourceManager(typeof(WebUtils).Namespace.Replace(".Utils", ".Resources.") + type.Name, typeof(WebUtils).Assembly);
					s_resources[type] = resources;
				}
			}
			return resources.GetString(key, Thread.CurrentThread.CurrentUICulture);
		}

		/// <summary>
		/// "true" in any case gives true; anything else, also a missing value, gives false.
		/// </summary>
		public static bool ConvertToBoolean(string value) {
			bool result;
			return bool.TryParse(value, out result) && result;
		}

		/// <summary>
		/// The option by its name (e.g. MAJOR_VERSION), in any case.
		/// </summary>
		public static PublishOption GetPublishOption(string versionType) {
			return (PublishOption) Enum.Parse(typeof(PublishOption), versionType, true);
		}

		/// <summary>
		/// The text after the last dot ("report.ice" gives "ice"); a name without a dot gives "".
		/// </summary>
		public static string GetFileExtension(string fileName) {
			if (fileName == null) {
				return null;
			}
			int index = fileName.LastIndexOf('.');
			return index < 0 ? string.Empty : fileName.Substring(index + 1);
		}
	}
}
