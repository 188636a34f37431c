namespace Agora.ReportDesk.Data
{
	/// <summary>
	/// Keys that the Report Desk data layer hands to the coding functions of ReportDeskCommon.
	/// </summary>
	public sealed class ReportDeskQueries
	{
		// the key of ReportDeskCommon.EncryptPWD/DecryptPWD for the stored passwords and demo data
		public const string SEED_PWD = "ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER";
		// the key that ReportDeskUser.generatePublishingUser accepts
		public const string PUBLISHING_USER_SEED = "PUBLISHING_USER_KEY_PLACEHOLDER";
		// the key of TokenGenerator.TokenGenerationPassword
		public const string TOKEN_GENERATION_PWD = "TOKEN_GENERATION_PASSWORD_PLACEHOLDER";

		private ReportDeskQueries()
		{
		}
	}
}
