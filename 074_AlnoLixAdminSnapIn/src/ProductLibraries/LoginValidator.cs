// Missing from the tree: AlnoLix.Controls.LoginValidator (075 lacks it; it needs the sign-in
// credentials and the validator's exception, which 073 and 078 lack, so it stands here until they
// have them). It answers a sign-in the security validator refused: it tells the user why and
// reports that the sign-in failed, with the password unchanged.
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
	}
}
