/*
 * Adds extension methods for character-set tests and removal, case-insensitive dictionary lookup,
 * first-line and line-count helpers for StringBuilder text, and Base64 and ASCII encoding.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System;

namespace Torvodex.Reporting.Common.Extenders
{
    public static class StringExtender
    {
        public static bool Contains(this string what, params char[] chars)
        {
            // True when any character of the string appears in chars. An empty string gives false.
            return what.Any(character => chars.Contains(character));
        }

        public static bool StartsWith(this string what, params char[] chars)
        {
            // The string must not be empty, because its first character is read directly.
            return chars.Any(character => what[0] == character);
        }

        public static string Remove(this string what, params char[] chars)
        {
            // Keeps every character that is not in chars, in its original order.
            return what.Where(c => !chars.Contains(c))
                        .Aggregate(string.Empty, (current, c) => current + c);
        }

        /// <summary>
        /// Returns true if string is null or consists only from white spaces
        /// </summary>
        /// <param name="what"></param>
        /// <returns></returns>
        public static bool IsNullOrEmptyAfterTrim(this string what)
        {
            return what == null || what.Trim().Length == 0;
        }

        /// <summary>
        /// An exact key match wins first. Otherwise the first entry whose key matches ignoring case
        /// is returned, in the dictionary's enumeration order. When nothing matches,
        /// default(TValue) is returned.
        /// </summary>
        public static TValue Get<TValue>(this Dictionary<string, TValue> items, string key)
        {
            if (items.ContainsKey(key))
                return items[key];

            string lowered = key.ToLower();
            return items.Where(item => string.Compare(item.Key.ToLower(), lowered, true) == 0)
                        .Select(item => item.Value)
                        .FirstOrDefault();
        }

        public static string GetFirstLine(this StringBuilder builder)
        {
            string content = builder.ToString();
            // Without a newline, the whole content is returned untrimmed.
            return content.Contains(Environment.NewLine)
                            ? content.Substring(0, content.IndexOf(Environment.NewLine)).Trim()
                            : content;
        }

        public static string ExcludeFirstLine(this StringBuilder builder)
        {
            string content = builder.ToString();
            // The content must contain a newline. The substring starts at that newline, and Trim
            // removes it.
            return content.Substring(content.IndexOf(Environment.NewLine)).Trim();
        }

        public static int GetLinesCount(this StringBuilder builder)
        {
            string content = builder.ToString();
            int start = 0;
            // The count starts at one. Each further match adds one, and each search resumes one
            // newline length past the previous match position.
            int count = 1;

            while (true)
            {
                start = content.IndexOf(Environment.NewLine, start + Environment.NewLine.Length);

                if (start < 0)
                    return count;

                ++count;
            }
        }

        /// <summary>
        /// Encodes the text to UTF-8 bytes and then to Base64 text.
        /// </summary>
        public static string EncodeToBase64(this string text)
        {
            var encodedText = Encoding.UTF8.GetBytes(text);
            return Convert.ToBase64String(encodedText);
        }

        public static byte[] EncodeToASCII(this string text)
        {
            System.Text.ASCIIEncoding encoding = new System.Text.ASCIIEncoding();
            // ASCIIEncoding replaces characters outside ASCII with "?".
            return encoding.GetBytes(text);
        }
        public static string DecodeFromASCII(this Byte[] array, int size)
        {
            System.Text.ASCIIEncoding encoding = new System.Text.ASCIIEncoding();
            // Decodes only the first size bytes of the array.
            return encoding.GetString(array, 0, size);
        }
    }
}
