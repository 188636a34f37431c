using System;
using System.Text;
using System.Runtime.InteropServices; 

namespace LansaRio.Common.Util.RalbeTec5
{
	public class PasswordSecurity
	{
		private static bool s_initialised = false;

		/// <summary>
		/// The offsets and lengths lay out a fixed 28-character record: user 1..3, OEOV 4..5, clear
		/// password 7..16, encrypted password 17..27. Positions 0 and 6 stay blank.
		/// </summary>
		private static int BUFFER_SIZE       = 28;
		private static int USER_OFFSET       = 1;
		private static int USER_LENGTH       = 3;
		private static int OEOV_OFFSET       = 4;
		private static int OEOV_LENGTH       = 2;
		private static int PASSWORD_OFFSET   = 7;
		private static int PASSWORD_LENGTH   = 10;
		private static int EPASSWORD_OFFSET  = 17;
		private static int EPASSWORD_LENGTH  = 11;
		private static string OEOV_VALUE       = "00";

        [DllImport("ssccur.dll", EntryPoint="ProcessRequest", ExactSpelling=true, CharSet=CharSet.Ansi)]
        internal static extern void Process(StringBuilder sb);

		private PasswordSecurity ()
		{
		}

		/// <summary>
		/// Decrypts the encrypted password
		/// </summary>
		/// <param name="strUsername">the username</param>
		/// <param name="strPassword">the encrypted password</param>
		/// <returns>The cleartext password</returns>
		public static String Decrypt (String strUsername, String strPassword)
		{
			// The buffer is modified in place by the native call, so the clear password is read
			// back from its fixed field afterwards.
			StringBuilder sbBuffer = InitialiseCobolBuffer (); 
		
			SetCobolField (sbBuffer, strUsername, USER_OFFSET, USER_LENGTH);
			SetCobolField (sbBuffer, OEOV_VALUE, OEOV_OFFSET, OEOV_LENGTH);
			SetCobolField (sbBuffer, strPassword, EPASSWORD_OFFSET, EPASSWORD_LENGTH);
		
			Process (sbBuffer);
		
			// Trim drops the padding spaces, so a password with leading or trailing spaces does
			// not round-trip.
			return GetCobolField (sbBuffer.ToString (), PASSWORD_OFFSET, PASSWORD_LENGTH).Trim ();
		}

		/// <summary>
		/// Encrypts a clear text password
		/// </summary>
		/// <param name="strUsername">the username</param>
		/// <param name="strPassword">the password</param>
		/// <returns>The encrypted password</returns>
		public static string Encrypt (string strUsername, string strPassword)
		{
			StringBuilder sbBuffer = InitialiseCobolBuffer (); 
		
			SetCobolField (sbBuffer, strUsername, USER_OFFSET, USER_LENGTH);
			SetCobolField (sbBuffer, OEOV_VALUE, OEOV_OFFSET, OEOV_LENGTH);
			SetCobolField (sbBuffer, strPassword, PASSWORD_OFFSET, PASSWORD_LENGTH);
		
			Process (sbBuffer);
						
			// The encrypted field is returned untrimmed, always 11 characters, padding included.
			return GetCobolField (sbBuffer.ToString (), EPASSWORD_OFFSET, EPASSWORD_LENGTH);
		}

		/// <summary>
		/// Initalise the serialised buffer used to pass information to and from RalbeTec
		/// </summary>
		/// <returns>the StringBuilder object that will be used to hold the serialised field data</returns>
		private static StringBuilder InitialiseCobolBuffer ()
		{
			// The buffer starts as 28 spaces so that any field left unset, or only partly filled,
			// reads back as blanks.
			StringBuilder sb = new StringBuilder ();

			for (int i = 0; i < BUFFER_SIZE; i++)
			{
				sb.Append (' ');
			}
			return sb;
		}

		/// <summary>
		/// Sets a cobol field with a supplied value
		/// </summary>
		/// <param name="sb">the StringBuilder object that the value will be set on</param>
		/// <param name="strValue">the value that will be set</param>
		/// <param name="nStartIndex">the position of the cobol field to set</param>
		/// <param name="nLength">the length of the cobol field</param>
		private static void SetCobolField (StringBuilder sb, string strValue, int nStartIndex, int nLength)
		{
			// Longer values are cut to the field width: a 12-character password keeps its first
			// 10. A null value throws here.
			int 	 intLen  = Math.Min (strValue.Length, nLength);
			int 	 intRHS  = nStartIndex + intLen;

			// Removing then inserting the same count keeps the buffer at 28, so later field
			// offsets do not shift. A shorter value overwrites only its own length; the rest of
			// the field stays as spaces.
			if (intRHS <= sb.Length)
			{
				sb.Remove (nStartIndex, intLen);
			}
			else
			{
				sb.Remove (nStartIndex, sb.Length);
			}
				
			sb.Insert (nStartIndex, strValue.Substring (0, intLen));
		}

		/// <summary>
		/// Gets the value of a TCOBOL field 
		/// </summary>
		/// <param name="strValue">the serialised buffer that contains the field</param>
		/// <param name="nStartIndex">the position of the cobol field in the buffer</param>
		/// <param name="nLength">the length of the cobol field</param>
		/// <returns>a string representation of the cobol field</returns>
		private static string GetCobolField (string strValue, int nStartIndex, int nLength)
		{
			return strValue.Substring (nStartIndex, nLength);
		}

		/// <summary>
		///  Is decryption enabled?
		/// </summary>
		/// <returns>True if enabled</returns>
		public static bool isEnabled ()
		{
			return s_initialised;			
		}
	}
}
