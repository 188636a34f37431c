/*
 * Splits each argument once into a name and a value and stores the pair in a case-insensitive
 * dictionary, which TryGetValue reads.
 */
using System;
using System.Collections.Generic;

namespace Torvodex.Common.Tools.CliTools.Common
{
	/// <summary>
	/// Command-line arguments as given: "/name:value" or "-name=value" pairs, keyed by name.
	/// </summary>
	public class RawArguments
	{
		private readonly Dictionary<string, string> _values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

		public RawArguments(IEnumerable<string> args)
		{
			foreach (string arg in args)
			{
				// All leading slashes and dashes are removed, so "--Level=Debug" and
				// "/level:Debug" both give the name Level. A repeated name keeps its last value.
				string item = arg.TrimStart('/', '-');
				// The first ':' or '=' splits the pair, so "/path:C:\tmp" gives the value
				// "C:\tmp". An argument with neither is stored with an empty value.
				int separator = item.IndexOfAny(new[] { ':', '=' });
				if (separator < 0)
					_values[item] = string.Empty;
				else
					_values[item.Substring(0, separator)] = item.Substring(separator + 1);
			}
		}

		public bool TryGetValue(string name, out string value)
		{
			return _values.TryGetValue(name, out value);
		}
	}
}
