/*
 * Reads localized strings from a named resource set in the assembly of the passed object's type,
 * and returns a fallback when a string is missing or empty.
 */
using System;
using System.Reflection;
using System.Resources;

namespace Dorveren.ElmeRio.Resources
{
	public class ResourceHelper
	{
		private ResourceManager rm;

		public ResourceHelper(String resourcePath, Object obj)
		{
			rm = new ResourceManager(resourcePath, obj.GetType().Assembly);
		}

		public String getResourceString(String stringId)
		{
			return getResourceString (stringId, "$Missing Externalization String$");
		}

		public String getResourceString(String stringId, String defaultValue)
		{
			String x = String.Empty;

			x = rm.GetString(stringId);
				
			if (string.IsNullOrEmpty(x))
			{
				x = defaultValue;	
			}
			return x;
		}
	}
}
