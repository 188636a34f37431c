namespace Agora.ReportDesk.Common
{
	/// <summary>
	/// Node categories that the Report Desk itself owns (document handlers use their own, between
	/// ReportDeskNode.CategoryMin and CategoryMax).
	/// </summary>
	public enum ReportDeskCategory
	{
		Location = 100000
	}
}
