namespace Agora.ReportDesk.Documents
{
	/// <summary>
	/// The node sub-type of a handler's ordinary nodes.
	/// </summary>
	public enum DocumentCommonNodeTypes
	{
		Standard = 0,
	}
}
