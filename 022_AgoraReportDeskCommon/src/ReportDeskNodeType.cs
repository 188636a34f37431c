namespace Agora.ReportDesk.Common
{
	/// <summary>The node type of a folder (ReportDeskNode's nodeType).</summary>
	public static class ReportDeskNodeType
	{
		public const short Folder = 1;
	}

	/// <summary>The sub type of a node in use (ReportDeskNode's nodeSubType).</summary>
	public static class ReportDeskActiveStatus
	{
		public const short Active = 0;
	}
}
