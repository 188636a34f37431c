/*
 * Kinds of drill-through entry: query data, extension data or blank, numbered 0 to 2.
 */
namespace Agora.ReportDesk.Documents.DrillThrough
{
	public enum ReportDeskMetaEntryType: int
	{
		QueryData=0,
		ExtensionData=1,
		Blank=2
	};
}
