namespace AlnoLix.Resource
{
	/// <summary>
	/// Texts of the login controls.
	/// </summary>
	public static class Strings_Controls
	{
		public const string Title_PasswordLifeTime = "Password Lifetime";
		public const string Sso_PasswordWillExpireLong = "Your password will expire in {0} day(s). Please change it soon.";
	}
}
