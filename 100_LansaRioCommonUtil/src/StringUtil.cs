using System;
using System.Text;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// String helpers.
	/// </summary>
	public static class StringUtil
	{
		/// <summary>
		/// The text before the first occurrence of the separator, or the whole text when there is
		/// none: "a, b" gives "a".
		/// </summary>
		public static string BeforeFirst(string text, char separator)
		{
			int index = text.IndexOf(separator);
			return index < 0 ? text : text.Substring(0, index);
		}

		/// <summary>
		/// Turns the escapes a resource text may hold (\n, \r, \t, \\, \", \') into their
		/// characters; any other backslash stays as it is.
		/// </summary>
		public static string DecodeEscapeCharacters(string text)
		{
			if (text == null || text.IndexOf('\\') < 0) return text;

			StringBuilder result = new StringBuilder(text.Length);
			for (int i = 0; i < text.Length; i++)
			{
				char c = text[i];
				if (c == '\\' && i + 1 < text.Length)
				{
					char next = text[i + 1];
					switch (next)
					{
						case 'n': result.Append('\n'); i++; continue;
						case 'r': result.Append('\r'); i++; continue;
						case 't': result.Append('\t'); i++; continue;
						case '\\': result.Append('\\'); i++; continue;
						case '"': result.Append('"'); i++; continue;
						case '\'': result.Append('\''); i++; continue;
					}
				}
				result.Append(c);
			}
			return result.ToString();
		}
	}
}
