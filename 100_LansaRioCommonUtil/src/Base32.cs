using System;
using System.Text;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Base32 text (RFC 4648 alphabet, no padding) of bytes and of string hashes, safe for file and
	/// key names.
	/// </summary>
	public static class Base32
	{
		private const string ALPHABET = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567";

		public static string ToBase32String(byte[] bytes)
		{
			StringBuilder result = new StringBuilder((bytes.Length * 8 + 4) / 5);
			int buffer = 0;
			int bits = 0;
			foreach (byte b in bytes)
			{
				buffer = (buffer << 8) | b;
				bits += 8;
				while (bits >= 5)
				{
					result.Append(ALPHABET[(buffer >> (bits - 5)) & 31]);
					bits -= 5;
				}
			}
			if (bits > 0)
			{
				result.Append(ALPHABET[(buffer << (5 - bits)) & 31]);
			}
			return result.ToString();
		}

		/// <summary>
		/// Base32 of the SHA-1 hash of the text's UTF-8 bytes.
		/// </summary>
		public static string GetBase32Hash(string text)
		{
			using (System.Security.Cryptography.SHA1 sha = System.Security.Cryptography.SHA1.Create())
			{
				return ToBase32String(sha.ComputeHash(Encoding.UTF8.GetBytes(text)));
			}
		}
	}
}
