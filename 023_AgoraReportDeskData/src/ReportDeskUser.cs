using Agora.Portal.Tokenizer;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Data
{
	/// <summary>
	/// A user signed on to the Report Desk: name, profile, security mask and admin flag as
	/// ReportDeskSystem.validateUser found them.
	/// </summary>
	public sealed class ReportDeskUser
	{
		// minutes that a portal token made by ToToken stays valid
		public const int TOKEN_TIMEOUT = 20;

		private string _userName = "";
		private string _profile = "";
		private int[] _securityMask = new int[ReportDeskSecurity.SEC_MASK_LENGTH];
		private bool _isAdmin;
		private bool _isValidUser;
		private string _hashPassword = "";
		private string _realPassword = "";

		private ReportDeskUser()
		{
		}

		/// <summary>
		/// Signs a user on against the Vision user table; throws when that fails.
		/// </summary>
		public ReportDeskUser(string userName, string password)
			: this(userName, password, false, LogonMode.IsVision)
		{
		}

		/// <summary>
		/// Signs a user on; throws when that fails.
		/// </summary>
		public ReportDeskUser(string userName, string password, bool isHashedPassword, LogonMode logonMode)
		{
			ReportDeskSystem.validateUser(userName, password, isHashedPassword, logonMode,
				out _profile, out _securityMask, out _isAdmin, out _hashPassword, out _userName, out _realPassword);
			_isValidUser = true;
		}

		/// <summary>
		/// The internal user that publishing runs as: an administrator under the given name and
		/// profile. Only the publishing seed makes a valid one.
		/// </summary>
		public static ReportDeskUser generatePublishingUser(string seed, string userName, string profile)
		{
			ReportDeskUser user = new ReportDeskUser();
			user._userName = userName;
			user._profile = profile;
			user._isValidUser = seed == ReportDeskQueries.PUBLISHING_USER_SEED;
			user._isAdmin = user._isValidUser;
			return user;
		}

		public string UserName
		{
			get { return _userName; }
		}

		public string Profile
		{
			get { return _profile; }
		}

		public int[] SecurityMask
		{
			get { return _securityMask; }
		}

		public bool isAdmin
		{
			get { return _isAdmin; }
		}

		public bool isValidUser
		{
			get { return _isValidUser; }
		}

		/// <summary>
		/// The password as stored on the server (coded with ReportDeskCommon.EncryptPWD).
		/// </summary>
		public string RealPassword
		{
			get { return _realPassword; }
		}

		/// <summary>
		/// A portal session token for this user (see TokenGenerator.extractInfo).
		/// </summary>
		public string ToToken()
		{
			TokenGenerator.TokenGenerationPassword = ReportDeskQueries.TOKEN_GENERATION_PWD;
			return TokenGenerator.generateToken(_userName, _profile, _securityMask, TOKEN_TIMEOUT, _hashPassword);
		}
	}
}
