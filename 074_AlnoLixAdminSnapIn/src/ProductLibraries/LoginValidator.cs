// Missing from the tree: AlnoLix.Controls.LoginValidator (075 lacks it; it needs the validator's
// exception, which 078 lacks, so it stands here until 078 has it). It answers a sign-in the
// security validator refused: it tells the user why and reports that the sign-in failed, with the
// password unchanged.
using AlnoLix.ServerLibrary;
using AlnoLix.SSO;
using Torvodex.Common.Controls;
using Torvodex.Common.Tools.Authentication;

namespace AlnoLix.Controls
{
	public static class LoginValidator
	{
		public static bool Validate(SSOSecurityValidatorException exception, AuthenticationCredentials credentials, SSOAuthentication authentication,
			out string password, out bool isAccountLocked, bool silent)
		{
			password = credentials.Password;
			isAccountLocked = false;
			if (!silent)
				CommonBox.ShowWarning(credentials.RepositoryName, exception.Message);
			return false;
		}

		/// <summary>The same answer for a login control: the ticket stays as it is and the refusal's text is the warning.</summary>
		public static bool Validate(SSOSecurityValidatorException exception, AuthenticationCredentials credentials, SSOAuthentication authentication,
			ref string ticket, out string warning, out bool userMustChangePassword)
		{
			string password;
			bool isAccountLocked;
			warning = exception.Message;
			userMustChangePassword = false;
			return Validate(exception, credentials, authentication, out password, out isAccountLocked, false);
		}
	}
}
