/*
 * Turns strings into encoded text with .NET cryptography streams. Plaintext bytes are pushed
 * through an encrypting CryptoStream into a Base64 CryptoStream over a MemoryStream, and the
 * Base64 text is returned, usually followed by a fixed marker suffix. CodePassword and CodeOneWay
 * derive the key from a SHA-256 hash of the very bytes they encrypt, so equal inputs give equal
 * output and no key is kept to reverse it. CodeTwoWay and DecodeTwoWay wrap Encrypt and Decrypt,
 * which share one static key and IV so that their output can be reversed. GetMD5, HashStringA11
 * and Hash11 produce plain hashes and short tokens.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using AlnoLix.Resource;
using System.IO;
using System.Threading;
using System.Globalization;

// Een mooie klas met wat hash functies

namespace AlnoLix.Tools
{
	internal static class DWCryptographyInternal
	{
	    internal static string CodePassword(string User, string PlainText, bool CaseSensitive, string Culture)
	    {
	        CultureInfo ci = null;
	        try
	        {
	            // A named culture is looked up first. The invariant culture (empty Name) falls
	            // back to the current UI culture, and so does a null or empty name. An unknown
	            // name also ends there, through the catch.
	            if (Culture != null && Culture.Length > 0)
	            {
	                ci = CultureInfo.GetCultureInfo(Culture);
	                if (ci.Name.Length <= 0)
	                {
	                    ci = Thread.CurrentThread.CurrentUICulture;
	                }
	            }
	            if (ci == null)
	            {
	                ci = Thread.CurrentThread.CurrentUICulture;
	            }
	        }
	        catch (Exception)
	        {
	            ci = Thread.CurrentThread.CurrentUICulture;
	        }
	        // normalize text to upper
	        string temp = PlainText;
	        if (!CaseSensitive)
	        {
	            // Upper-casing with the chosen culture makes the password case-insensitive, so
	            // "abc" and "ABC" give the same output; the user name is lower-cased in both
	            // modes.
	            temp = temp.ToUpper(ci);
	        }
	        // For user "Ann" and password "abc" in case-insensitive mode, with a culture that maps
	        // these letters as usual, the encoded bytes are those of "DWCore:ann.ABC!". A null
	        // User throws here.
	        byte[] bytIn = System.Text.Encoding.UTF8.GetBytes("DWCore:" + User.ToLower(ci) + "." + temp + "!");
	        string encString;
	        using (MemoryStream msIn = new MemoryStream())
	        {
	            using (ToBase64Transform base64Encoder = new ToBase64Transform())
	            {
	                using (CryptoStream base64Stream = new CryptoStream(msIn, base64Encoder, CryptoStreamMode.Write)) //writes a base64 encoded byte stream
	                {
	                    using (SHA256 sha256 = new SHA256Managed())
	                    {
	                        byte[] pass = new byte[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16 };
	                        // The key is the 32-byte SHA-256 hash of the same bytes that are
	                        // encrypted, so the result depends only on the input; pass is the
	                        // 16-byte IV that the 128-bit block size requires.
	                        using (ICryptoTransform encryptor = RIJNDAELMANAGED.CreateEncryptor(sha256.ComputeHash(bytIn), pass))
	                        {
	                            using (CryptoStream cryptoStream = new CryptoStream(base64Stream, encryptor, CryptoStreamMode.Write))
	                            {
	                                //Write it out
	                                cryptoStream.Write(bytIn, 0, bytIn.Length);
	                                // Closing the encrypting stream writes the final padded block
	                                // into the Base64 stream, and closing the Base64 stream
	                                // afterwards flushes its last group; reading msIn before both
	                                // closes would cut the output short.
	                                cryptoStream.Close();
	                            }
	                        }
	                        sha256.Clear();
	                    }
	                    base64Stream.Close();
	                }
	                base64Encoder.Clear();
	            }
	            if (CaseSensitive)
	            {
	                // MemoryStream.ToArray still works after the stream chain has closed msIn. In
	                // case-insensitive mode the marker is appended upper-cased, so the two modes
	                // end with different suffixes.
	                encString = Encoding.UTF8.GetString(msIn.ToArray()) + "?pW:DwC?";
	            }
	            else
	            {
	                encString = Encoding.UTF8.GetString(msIn.ToArray()) + "?pW:DwC?".ToUpperInvariant();
	            }
	            msIn.Close();
	        }
	        return encString;
	    }

		/// <summary>
		/// Built the same way as CodePassword, but without culture or case handling:
		/// additionalString is used as given and PlainText is not altered, so "x" and "X" give
		/// different results.
		/// </summary>
		internal static string CodeOneWay(string additionalString, string PlainText)
		{
			string temp = PlainText;
			byte[] bytIn = System.Text.Encoding.UTF8.GetBytes("DWCore:" + additionalString + "." + temp + "!");
			string encString;
			using (MemoryStream msIn = new MemoryStream())
			{
				using (ToBase64Transform base64Encoder = new ToBase64Transform())
				{
					using (CryptoStream base64Stream = new CryptoStream(msIn, base64Encoder, CryptoStreamMode.Write))//writes a base64 encoded byte stream
					{
						using (SHA256 sha256 = new SHA256Managed())
						{
							byte[] pass = new byte[] { 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16 };
							using (ICryptoTransform encryptor = RIJNDAELMANAGED.CreateEncryptor(sha256.ComputeHash(bytIn), pass))
							{
								using (CryptoStream cryptoStream = new CryptoStream(base64Stream, encryptor, CryptoStreamMode.Write))
								{
									//Write it out
									cryptoStream.Write(bytIn, 0, bytIn.Length);
									cryptoStream.Close();
								}
							}
							sha256.Clear();
						}
						base64Stream.Close();
					}
					base64Encoder.Clear();
				}

				encString = Encoding.UTF8.GetString(msIn.ToArray()) + "?oW:DwC?";
				msIn.Close();
			}
			return encString;
		}

		internal static string CodeTwoWay(string PlainText)
		{
			string encString = Encrypt(PlainText);
			return encString + "?tW:DwC?";
		}

		internal static string CodeTwoWayAsASCII(string PlainText)
		{
			string encString = EncryptAsASCII(PlainText);
			return encString + "?tW:DwC?";
		}

		internal static string DecodeTwoWay(string encryptedString)
		{
			string temp = encryptedString;
			// Input without the marker is decrypted as is. Base64 text contains no '?', so
			// stripping the marker leaves only the encoded part.
			if (temp.EndsWith("?tW:DwC?"))
			{
				temp = temp.Replace("?tW:DwC?", string.Empty);
			}
			return Decrypt(temp);
		}

		internal static string DecodeTwoWayAsASCII(string encryptedString)
		{
			string temp = encryptedString;
			if (temp.EndsWith("?tW:DwC?"))
			{
				temp = temp.Replace("?tW:DwC?", string.Empty);
			}
			return DecryptAsASCII(temp);
		}

		/// <summary>
		/// Encrypt (plain) string.
		/// </summary>
		/// <param name="plainString">Plain format.</param>
		/// <returns>Encrypted string.</returns>
		internal static string Encrypt(string plainString)
		{
			string retString;
			// UTF-8 lets any character survive a round trip through Decrypt; the ASCII pair below
			// turns characters outside ASCII into '?'.
			byte[] bytIn = System.Text.Encoding.UTF8.GetBytes(plainString);
			using (var msIn = new MemoryStream())
			{
				using (ToBase64Transform base64Encoder = new ToBase64Transform())
				{
					using (CryptoStream base64Stream = new CryptoStream(msIn, base64Encoder, CryptoStreamMode.Write))//writes a base64 encoded byte stream
					{
						// Uses the static key and IV, so Decrypt reverses the result. With the
						// library's default PKCS7 padding, an empty string still yields one
						// 16-byte block, which is 24 Base64 characters.
						using (ICryptoTransform encryptor = RIJNDAELMANAGED.CreateEncryptor(m_bytKey, m_bytIV))
						{
							using (CryptoStream encryptedStream = new CryptoStream(base64Stream, encryptor, CryptoStreamMode.Write))
							{
								encryptedStream.Write(bytIn, 0, bytIn.Length);
								encryptedStream.Close();
							}
						}
						base64Stream.Close();
					}
					base64Encoder.Clear();
				}
				retString = Encoding.UTF8.GetString(msIn.ToArray());
				msIn.Close();
			}
			return retString;
		}

		/// <summary>
		/// Encrypt (plain) string as ASCII string.
		/// </summary>
		/// <param name="plainString">Plain format.</param>
		/// <returns>Encrypted string.</returns>
		internal static string EncryptAsASCII(string plainString)
		{
			string retString;
			byte[] bytIn = System.Text.Encoding.ASCII.GetBytes(plainString);
			using (MemoryStream msIn = new MemoryStream())
			{
				using (ToBase64Transform base64Encoder = new ToBase64Transform())
				{
					using (CryptoStream base64Stream = new CryptoStream(msIn, base64Encoder, CryptoStreamMode.Write))//writes a base64 encoded byte stream
					{
						using (ICryptoTransform encryptor = RIJNDAELMANAGED.CreateEncryptor(m_bytKey, m_bytIV))
						{
							using (CryptoStream encryptedStream = new CryptoStream(base64Stream, encryptor, CryptoStreamMode.Write))
							{
								encryptedStream.Write(bytIn, 0, bytIn.Length);
								encryptedStream.Close();
							}
						}
						base64Stream.Close();
					}
					base64Encoder.Clear();
				}
				retString = Encoding.ASCII.GetString(msIn.ToArray());
				msIn.Close();
			}
			return retString;
		}

		/// <summary>
		/// Calculates a MD5 hash for a given string.
		/// </summary>
		/// <param name="s">String for calculation.</param>
		/// <returns>MD5 hash.</returns>
		internal static string GetMD5(string s)
		{
			string retString = string.Empty;

			// Create an instance of the MD5 class
			var md5 = System.Security.Cryptography.MD5.Create();

			// Create the hash value from the array of bytes
			byte[] hash;
			// Characters outside ASCII become '?' before hashing; the 16-byte digest is written as
			// 32 lowercase hex characters.
			byte[] bytes = new ASCIIEncoding().GetBytes(s);
			hash = md5.ComputeHash(bytes);

			//The hash code will be output as a string composed of the hexidecimal value of each byte.
			StringBuilder sb = new StringBuilder();
			foreach (byte b in hash)
			{
				sb.Append(b.ToString("x2"));
			}
			retString = sb.ToString();

			return retString;
		}

		/// <summary>
		/// Decrypt encrypted string.
		/// </summary>
		/// <param name="encryptedString">Encrypted format.</param>
		/// <returns>Plain format.</returns>
		internal static string Decrypt(string encryptedString)
		{
			string plainString;

			// Reverses Encrypt: the text is Base64-decoded and then decrypted. Input that is not
			// valid Base64 throws while it is being read.
			byte[] bytIn = System.Text.Encoding.UTF8.GetBytes(encryptedString);

			using (MemoryStream msIn = new MemoryStream(bytIn))
			{
				using (FromBase64Transform base64Decoder = new FromBase64Transform())
				{
					using (CryptoStream base64Stream = new CryptoStream(msIn, base64Decoder, CryptoStreamMode.Read))
					{
						using (ICryptoTransform encryptor = RIJNDAELMANAGED.CreateDecryptor(m_bytKey, m_bytIV))
						{
							using (CryptoStream encryptedStream = new CryptoStream(base64Stream, encryptor, CryptoStreamMode.Read))
							{
								using (MemoryStream back = new MemoryStream())
								{
									byte[] buffer = new byte[1024];
									int read;
									do
									{
										// Reads in 1024-byte chunks until the decrypting stream
										// returns 0, so plaintext of any length ends up in back.
										read = encryptedStream.Read(buffer, 0, 1024);
										if (read > 0)
										{
											back.Write(buffer, 0, read);
										}
									} while (read > 0);
									plainString = Encoding.UTF8.GetString(back.ToArray());
									back.Close();
								}
								encryptedStream.Close();
							}
						}
						base64Stream.Close();
					}
					base64Decoder.Clear();
				}
				msIn.Close();
			}

			return plainString;
		}

		/// <summary>
		/// Decrypt encrypted string.
		/// </summary>
		/// <param name="encryptedString">Encrypted format.</param>
		/// <returns>Plain format.</returns>
		internal static string DecryptAsASCII(string encryptedString)
		{
			string plainString;

			byte[] bytIn = System.Text.Encoding.ASCII.GetBytes(encryptedString);

			using (MemoryStream msIn = new MemoryStream(bytIn))
			{
				using (FromBase64Transform base64Decoder = new FromBase64Transform())
				{
					using (CryptoStream base64Stream = new CryptoStream(msIn, base64Decoder, CryptoStreamMode.Read))
					{
						using (ICryptoTransform encryptor = RIJNDAELMANAGED.CreateDecryptor(m_bytKey, m_bytIV))
						{
							using (CryptoStream encryptedStream = new CryptoStream(base64Stream, encryptor, CryptoStreamMode.Read))
							{
								using (MemoryStream back = new MemoryStream())
								{
									byte[] buffer = new byte[1024];
									int read;
									do
									{
										read = encryptedStream.Read(buffer, 0, 1024);
										if (read > 0)
										{
											back.Write(buffer, 0, read);
										}
									} while (read > 0);
									plainString = Encoding.ASCII.GetString(back.ToArray());
									back.Close();
								}
								encryptedStream.Close();
							}
						}
						base64Stream.Close();
					}
					base64Decoder.Clear();
				}
				msIn.Close();
			}

			return plainString;
		}

		/// <summary>
		/// Maakt een hash/token van een willekeurige string.
		/// </summary>
		/// <returns>De hash/token</returns>
		internal static Int32 HashStringA11(string szStr)
		{
            // Set the hash
			Int32 nHash = 5381;
			// Works on ASCII bytes, so every non-ASCII character counts as '?'. For "A" (65): 5381
			// * 33 = 177573, and XOR 65 gives 177636.
			byte[] bytIn = System.Text.Encoding.ASCII.GetBytes(szStr);

			foreach (var p in bytIn)
			{
				unchecked
				{
					nHash = ((nHash << 5) + nHash) ^ p; /* hash = (hash * 33) ^ p */
				}
			}

			return nHash;
		}

		/// <summary>
		/// Maakt een hash van de string in Hash11 formaat, een string die begint met een ~ tilde, verder alfa-numeriek.
		/// </summary>
		internal static string Hash11(string plainString)
		{
			const string prefix = "~";

			// Set the hash
			string theString = plainString.ToUpper();
			// Distinct bytes are counted over the UTF-8 form, while HashStringA11 reads the same
			// upper-cased text as ASCII.
			byte[] bytIn = System.Text.Encoding.UTF8.GetBytes(theString);
			Int64 hash = HashStringA11(theString);
			// Adding Int32.MaxValue in 64-bit arithmetic shifts the signed 32-bit hash upward
			// before the radix conversion.
			hash += Int32.MaxValue;
			// Following should be unique
			Int64 lenhash = theString.Length;
			Boolean[] cCount = new bool[256];
			for (int i = 0; i < bytIn.Length; ++i)
			{
				cCount[bytIn[i]] = true;
			}
			Int64 charc = 0;
			for (int i = 0; i < cCount.Length; ++i)
			{
				if (cCount[i]) charc++;
			}
			// Packs the length and the distinct-byte count into one number: "AB" has length 2 and
			// 2 distinct bytes, giving 2 * 256 + 2 = 514.
			Int64 id = (lenhash * 256) + charc;


			string retval = prefix;
			retval += AnyRadix.ConvertToAnyRadix(hash, "Ra62");
			retval += AnyRadix.ConvertToAnyRadix(id, "Ra62");
			// The cap includes the "~", so any digits of the id part beyond 11 characters are
			// dropped.
			if (retval.Length > 11)
			{
				retval = retval.Substring(0, 11);
			}
			return retval;
		}

		/// <summary>
		/// Encryption key. 16 bytes MUST have value
		/// </summary>
		static private byte[] m_bytKey = new byte[] { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };

		/// <summary>
		/// Encryption IV. 16 bytes MUST have value
		/// </summary>
		static private byte[] m_bytIV = new byte[] { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };

		/// <summary>
		/// Serves only as a factory for encryptors and decryptors. The key and IV are passed on
		/// each call, and its default settings (CBC mode, PKCS7 padding, 128-bit block) apply to
		/// every method.
		/// </summary>
		static private RijndaelManaged RIJNDAELMANAGED = new RijndaelManaged();
	}
}
