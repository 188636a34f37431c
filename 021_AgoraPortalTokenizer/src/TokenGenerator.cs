/*
 * Turns a user name, profile, security mask, timeout, creation time and password hash into a text
 * token, and reads those fields back out of it. Generation joins the fields with tabs, takes their
 * UTF-16 bytes, and writes each byte as three base-7 digits using one of nine randomly chosen
 * alphabets. It then appends a random offset character and inserts the alphabet's marker at that
 * offset. Extraction reverses each step in the opposite order. Both directions require the
 * matching static password property to be set first; otherwise they throw.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace Agora.Portal.Tokenizer
{
	public class TokenGenerator
	{
		private static string _tokenGenerationPassword			= "";
		private static string _tokenExtractionPassword			= "";

		//-----------------------------------------------------------------
		// These arrays should, and only should, very from project to 
		// project. This is because it makes difficult for a hacker to
		// find a pattern of seemingly random characters for the Token.
		//-----------------------------------------------------------------
		private static char[] TokenIndexes			= {'d','t','b','w','n','u','k','x','4','8','j'};
		/// <summary>
		/// The position of a character in TokenOffsets is the index where the alphabet marker from
		/// TokenIndexes is inserted into the token.
		/// </summary>
		private static char[] TokenOffsets			= {'v','w','q','1','n','y','r','k','8','l','p'};

		private static char[] TokenChars_0			= {'a','2','v','r','h','k','b'};
		private static char[] TokenChars_1			= {'n','e','j','w','y','b','i'};
		private static char[] TokenChars_2			= {'l','e','x','y','2','9','h'};
		private static char[] TokenChars_3			= {'k','w','7','n','2','x','j'};
		private static char[] TokenChars_4			= {'a','b','w','1','n','e','z'};
		private static char[] TokenChars_5			= {'u','6','q','n','j','d','l'};
		private static char[] TokenChars_6			= {'k','e','8','x','d','q','9'};
		private static char[] TokenChars_7			= {'a','6','2','b','j','s','x'};
		private static char[] TokenChars_8			= {'o','6','0','r','7','3','l'};

		/// <summary>
		/// Each of the nine rows has TokenBase (7) characters; a character's position in its row is
		/// its base-7 digit.
		/// </summary>
		private static char[][] Tokens				= {TokenChars_0, TokenChars_1, TokenChars_2, TokenChars_3, TokenChars_4, TokenChars_5, TokenChars_6, TokenChars_7, TokenChars_8};

		private static int TokenBase				= 7;
		private static int TokenCount				= 9;
		private static int TokenOffsetCount			= 11;

		private const string ERROR_TOKEN			= "ooooooooERRORooooooo";
		public const string INVALID_USER_OR_PASSWORD= "ooooooooINVALIDooooUSERooooORooooooPASSWORDooooo";

		public static string TokenGenerationPassword
		{
			set
			{
				_tokenGenerationPassword = value;
			}
		}

		public static string TokenExtractionPassword
		{
			set
			{
				_tokenExtractionPassword = value;
			}
		}

		public static string generateToken(string userName,
										   string profile,
										   int[] secMask,
										   int timeout,
										   string hashedPassword)
		{
			string secMaskStr = "";
			// Joins the mask values with commas, so {1,2,3} becomes "1,2,3". An empty array makes
			// secMask.Length-1 equal -1, which throws IndexOutOfRangeException.
			for (int i=0; i<secMask.Length-1; ++i)
			{
				secMaskStr += secMask[i] + ",";
			}
			secMaskStr += "" + secMask[secMask.Length-1];

			return generateToken(userName, 
							     profile, 
								 secMaskStr, 
								 timeout, 
								 hashedPassword);
		}

		public static string generateToken(string userName,
										   string profile,
										   string secMask,
										   int timeout,
										   string hashedPassword)
		{
			checkTokenGenerationPassword();

			string ret = "";

			try
			{
				ret = "";
				int indexUsed = 0;

				// Picks the alphabet row (0 to 8) used for every digit in this token.
				indexUsed = NextRandom(TokenCount);

				string strVal = 
								userName +
								"\t" +
								profile +
								"\t" +
								secMask +
								"\t" +
								timeout +
								"\t" +
								DateTime.Now.Ticks +
								"\t" +
								hashedPassword;

				// Encoding.Unicode is UTF-16, so each character gives two bytes, and each byte
				// becomes three token characters.
				byte[] valBytes = Encoding.Unicode.GetBytes(strVal);

				for (int i=0; i<valBytes.Length; ++i)
					ret += DecimalToBase(valBytes[i], indexUsed);

				int randOffset = NextRandom(TokenOffsetCount);

				ret += "" + TokenOffsets[randOffset];
				// The offset is 0 to 10. The encoded body always holds at least 36 characters
				// (five tabs give 10 bytes), so the insert index is always inside the string.
				ret = ret.Insert(randOffset, "" + TokenIndexes[indexUsed]);
			}
			catch (Exception)
			{
				ret = ERROR_TOKEN;
			}

			return ret;
		}

		public static void extractInfo(string tokenBuffer,
									   ref string userName,
									   ref string profile,
									   ref string secMask,
									   ref int timeout,
									   ref long timeCreatedTicks,
									   ref string hashPassword)
		{
			checkTokenExtractionPassword();

			// The last character names the offset, which says where to find the alphabet marker.
			char offsetChar = tokenBuffer.ToCharArray(tokenBuffer.Length-1, 1)[0];
			int offset = -1;
			for (int i=0; i<TokenOffsets.Length; ++i)
			{
				if (TokenOffsets[i] == offsetChar)
				{
					offset = i;
					break;
				}
			}
			if (offset == -1)
				throw new Exception("Invalid Token Passed In");

			char indexChar = tokenBuffer.ToCharArray(offset, 1)[0];
			int index = -1;
			for (int i=0; i<TokenIndexes.Length; ++i)
			{
				if (TokenIndexes[i] == indexChar)
				{
					index = i;
					break;
				}
			}
			if (index == -1)
				throw new Exception("Invalid Token Passed In");

			// Removes the marker at the offset, then the trailing offset character, leaving only
			// the digit triplets.
			string tokenStr = tokenBuffer.Substring(0, offset) + 
							  tokenBuffer.Substring(offset+1);
			tokenStr = tokenStr.Substring(0, tokenStr.Length - 1);

			if ((tokenStr.Length % 3) != 0)
				throw new Exception("Invalid Token Passed In");

			byte[] newBytes = new byte[tokenStr.Length/3];

			char[] curChars;
			string curStr = "";
			for (int i=0; i<newBytes.Length; ++i)
			{
				curChars = tokenStr.Substring(i*3, 3).ToCharArray();
				curStr = "";
				for (int j=0; j<3; ++j)
				{
					for (int k=0; k<TokenBase; ++k)
					{
						if (curChars[j] == Tokens[index][k])
						{
							// A character missing from the alphabet adds no digit, so the triplet
							// reads as a shorter number instead of failing.
							curStr += "" + k;
							break;
						}
					}
				}

				// An empty string after trimming makes BaseToDecimal return 0. Three base-7 digits
				// can reach 342, so anything above 255 is rejected.
				curStr = curStr.TrimStart(new char[]{'0'});
				int curInt = BaseToDecimal(curStr);
				if ((curInt > 255) || (curInt < 0))
					throw new Exception("Invalid Token Passed In");

				newBytes[i] = (byte)curInt;
			}

			string fullStr = Encoding.Unicode.GetString(newBytes);
			string[] strings = fullStr.Split(new char[]{'\t'});

			// A tab inside any field changes the piece count, so such a token fails to parse here.
			if (strings.Length != 6)		// username, profile, secMask, timeout, timecreated, Password Hash
				throw new Exception("Invalid Token Passed In");

			try
			{
				userName = strings[0];
				profile = strings[1];
				secMask = strings[2];
				timeout = int.Parse(strings[3]);
				timeCreatedTicks = long.Parse(strings[4]);
				hashPassword = strings[5];
			}
			catch (Exception)
			{
				throw new Exception("Invalid Token Passed In");
			}
		}

		private static int BaseToDecimal (string baseVal)
		{
			int dec = 0;
			int curVal = 0;
			for (int i=0; i<baseVal.Length; ++i)
			{
				curVal = int.Parse(baseVal.Substring(i, 1));
				// The leftmost digit carries the highest power. For example, "404" gives 4*49 +
				// 0*7 + 4 = 200.
				dec += curVal * (int)(Math.Pow(TokenBase, baseVal.Length-1 - i));
			}

			return dec;
		}

		/// <summary>
		/// Writes the byte as three digits with the least significant digit last. With row 0, 200
		/// gives digits 4,0,4, which become "hah".
		/// </summary>
		private static string DecimalToBase (int iDec, int tokenIndex)
		{
			String str		= "";
			char[] strArray	= new char[3];
			int pos			= 3;

			while (iDec > 0)
			{
				int num = iDec % TokenBase; 
				strArray[--pos] = Tokens[tokenIndex][num];
				iDec /= TokenBase;
			}
            
			for (int i=0; i<strArray.Length; ++i)
				str += strArray.GetValue(i);

			// Slots the loop never filled stay '\0' and become the row's zero digit. Byte 0 fills
			// no slot and yields "aaa".
			return str.Replace('\0', Tokens[tokenIndex][0]);
		}

		private static int NextRandom (int maxExclusive)
		{
			byte[] buffer = new byte[4];
			using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
			{
				rng.GetBytes(buffer);
			}
			// Draws four random bytes and reduces the resulting unsigned value modulo
			// maxExclusive, so the result lies between 0 and maxExclusive-1.
			return (int)(BitConverter.ToUInt32(buffer, 0) % (uint)maxExclusive);
		}

		private static void checkTokenGenerationPassword()
		{
			// Generation is refused unless the password set through TokenGenerationPassword equals
			// this literal exactly.
			if (! _tokenGenerationPassword.Equals("TOKEN_GENERATION_PASSWORD_PLACEHOLDER"))
				throw new Exception("Invalid Token Generation Password");
		}

		private static void checkTokenExtractionPassword()
		{
			// Extraction has its own literal, checked separately from the generation password.
			if (! _tokenExtractionPassword.Equals("TOKEN_EXTRACTION_PASSWORD_PLACEHOLDER"))
				throw new Exception("Invalid Token Extraction Password");
		}
	}
}
