namespace Agora.ReportDesk.Data
{
	/// <summary>
	/// How a user signs on: against the Vision user table, or through Global Security (020),
	/// which maps the global user to a Vision user and leaves the password check to itself.
	/// </summary>
	public enum LogonMode
	{
		IsVision,
		IsGlobal
	}
}
