using System;
using System.Text;
using System.IO;

namespace AlnoLix.Tools.SSO
{
	/// <summary>
	/// Security and password settings
	/// </summary>
	public sealed class UserSecurity
	{
		private const Int32 VERSION = 1;
		private const String HEADER = "+COS-USERSECURITY+";
		private const String NULLSTRING = " ";
		private const String TRUESTRING = "1";
		private const String FALSESTRING = "0";

        /// <summary>
		/// Default constructor. Use this value to let SSO_IServer provide application defaults values.
        /// </summary>
		public UserSecurity()
		{
		}

		private Nullable<Int32> m_MinimumPasswordLength = null;
		private Nullable<Int32> m_MaximumPasswordLength = null;
		private Nullable<Int32> m_MaximumBadLoginAttemps = null;
		private Nullable<Int32> m_MaximumPasswordLifeTime = null;
		private Nullable<Int32> m_MaximumPasswordHistorySize = null;
		private Nullable<Int32> m_MaximumNumberOfRepeatedCharacters = null;
		private Nullable<Boolean> m_UseCaseSensitivePassword = null;
		private Nullable<Boolean> m_RequestLowerCharInPassword = null;
		private Nullable<Boolean> m_RequestUpperCharInPassword = null;
		private Nullable<Boolean> m_RequestNumberInPassword = null;
		private Nullable<Boolean> m_RequestSpeacialCharInPassword = null;
		private Nullable<Boolean> m_AllowNameAsPassword = null;

		/// <summary>
		/// The minimum password length requirement.
		/// Must be 0 or higher.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Int32> MinimumPasswordLength
		{
			get { return m_MinimumPasswordLength; }
			set { m_MinimumPasswordLength = value; }
		}

		/// <summary>
		/// The maximum password length requirement.
		/// Must be 0 or higher. 0 is unlimited
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Int32> MaximumPasswordLength
		{
			get { return m_MaximumPasswordLength; }
			set { m_MaximumPasswordLength = value; }
		}

		/// <summary>
		/// The number of bad login attemps before an account gets locked.
		/// Must be 0 or higher. 0 is unlimited.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Int32> MaximumBadLoginAttemps
		{
			get { return m_MaximumBadLoginAttemps; }
			set { m_MaximumBadLoginAttemps = value; }
		}

		/// <summary>
		/// The number of days for a password to be valid before it gets expired.
		/// Must be 0 or higher. 0 is unlimited.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Int32> MaximumPasswordLifeTime
		{
			get { return m_MaximumPasswordLifeTime; }
			set { m_MaximumPasswordLifeTime = value; }
		}

		/// <summary>
		/// The number of passwords stored already used.
		/// Must be 0 or higher. 0 is default, to store only the current.
		/// History is not in use..
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Int32> MaximumPasswordHistorySize
		{
			get	{ return m_MaximumPasswordHistorySize; }
			set	{ m_MaximumPasswordHistorySize = value; }
		}

		/// <summary>
		/// Indicates if to use case sensitive password
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Boolean> UseCaseSensitivePassword
		{
			get { return m_UseCaseSensitivePassword; }
			set { m_UseCaseSensitivePassword = value; }
		}

		/// <summary>
		/// Maximum number of repeated characters in password. 0 is default.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Int32> MaximumNumberOfRepeatedCharacters
		{
			get { return m_MaximumNumberOfRepeatedCharacters; }
			set { m_MaximumNumberOfRepeatedCharacters = value; }
		}

		/// <summary>
		/// Require password to contain small letters.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Boolean> RequestLowerCharInPassword
		{
			get { return m_RequestLowerCharInPassword; }
			set { m_RequestLowerCharInPassword = value; }
		}

		/// <summary>
		/// Require password to contain capital letters.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Boolean> RequestUpperCharInPassword
		{
			get { return m_RequestUpperCharInPassword; }
			set { m_RequestUpperCharInPassword = value; }
		}

		/// <summary>
		/// Require password to contain numbers.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Boolean> RequestNumberInPassword
		{
			get { return m_RequestNumberInPassword; }
			set { m_RequestNumberInPassword = value; }
		}

		/// <summary>
		/// Require password to contain special characters (!,",#,%, etc).
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Boolean> RequestSpecialCharInPassword
		{
			get { return m_RequestSpeacialCharInPassword; }
			set { m_RequestSpeacialCharInPassword = value; }
		}

		/// <summary>
		/// Allow that the name is used as password.
		/// Null is allowed, meaning no change.
		/// </summary>
		public Nullable<Boolean> AllowNameAsPassword
		{
			get { return m_AllowNameAsPassword; }
			set { m_AllowNameAsPassword = value; }
		}

		private String NumberToString(Nullable<Int32> number)
		{
			if (number.HasValue)
			{
				return number.Value.ToString();
			}
			else
			{
				return NULLSTRING;
			}
		}

		private Nullable<Int32> StringToNumber(String text)
		{
			Nullable<Int32> ret = null;
			if (text != NULLSTRING)
			{
				ret = Convert.ToInt32(text);
			}
			return ret;
		}

		private String BooleanToString(Nullable<Boolean> boolean)
		{
			if (boolean.HasValue)
			{
				if (boolean.Value)
					return TRUESTRING;
				return FALSESTRING;
			}
			return NULLSTRING;
		}

		private Nullable<Boolean> StringToBoolean(String text)
		{
			Nullable<Boolean> ret = null;
			if (text != NULLSTRING)
			{
				ret = (text == TRUESTRING);
			}
			return ret;
		}

		/// <summary>
		/// Serialize this UserSecurity object
		/// </summary>
		/// <returns>The serialized group</returns>
		public String Serialize()
		{
			String serializedString = String.Empty;
			using (MemoryStream msIn = new MemoryStream())
			{
				using (StreamWriter stream = new StreamWriter(msIn))
				{
					stream.WriteLine(HEADER); //Identifier and version.
					stream.WriteLine(VERSION.ToString());

					stream.WriteLine(NumberToString(this.m_MinimumPasswordLength));
					stream.WriteLine(NumberToString(this.m_MaximumPasswordLength));
					stream.WriteLine(NumberToString(this.m_MaximumBadLoginAttemps));
					stream.WriteLine(NumberToString(this.m_MaximumPasswordLifeTime));
					stream.WriteLine(NumberToString(this.m_MaximumPasswordHistorySize));
					stream.WriteLine(NumberToString(this.m_MaximumNumberOfRepeatedCharacters));

					stream.WriteLine(BooleanToString(this.m_UseCaseSensitivePassword));
					stream.WriteLine(BooleanToString(this.m_RequestLowerCharInPassword));
					stream.WriteLine(BooleanToString(this.m_RequestUpperCharInPassword));
					stream.WriteLine(BooleanToString(this.m_RequestNumberInPassword));
					stream.WriteLine(BooleanToString(this.m_RequestSpeacialCharInPassword));
					stream.WriteLine(BooleanToString(this.m_AllowNameAsPassword));

					stream.Close();
				}
				serializedString = Encoding.UTF8.GetString(msIn.ToArray());
				msIn.Close();
			}
			return serializedString;
		}


		/// <summary>
		/// Deserialize the input packet and set property values
		/// </summary>
		public void Deserialize(String input)
		{
			if ((input != null) && (input.Length > 0))
			{
				using (MemoryStream msIn = new MemoryStream(Encoding.UTF8.GetBytes(input)))
				{
					using (StreamReader stream = new StreamReader(msIn))
					{
						String header = stream.ReadLine();

						if (header != HEADER)
						{
							throw new DWCoreNotSupportedArgumentException("input", input);
						}
						String version = stream.ReadLine();
						Int32 nextVersion = Convert.ToInt32(version);

						if (nextVersion >= 1)
						{
							m_MinimumPasswordLength = this.StringToNumber(stream.ReadLine());
							m_MaximumPasswordLength = this.StringToNumber(stream.ReadLine());
							m_MaximumBadLoginAttemps = this.StringToNumber(stream.ReadLine());
							m_MaximumPasswordLifeTime = this.StringToNumber(stream.ReadLine());
							m_MaximumPasswordHistorySize = this.StringToNumber(stream.ReadLine());
							m_MaximumNumberOfRepeatedCharacters = this.StringToNumber(stream.ReadLine());

							m_UseCaseSensitivePassword = this.StringToBoolean(stream.ReadLine());
							m_RequestLowerCharInPassword = this.StringToBoolean(stream.ReadLine());
							m_RequestUpperCharInPassword = this.StringToBoolean(stream.ReadLine());
							m_RequestNumberInPassword = this.StringToBoolean(stream.ReadLine());
							m_RequestSpeacialCharInPassword = this.StringToBoolean(stream.ReadLine());
							m_AllowNameAsPassword = this.StringToBoolean(stream.ReadLine());
						}

						stream.Close();
					}
					msIn.Close();
				}
			}
		}
	}
}
