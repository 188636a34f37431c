/*
 * Comparison operators for drill-through entry filters, numbered from 0 for none through 9 for
 * not-like.
 */
namespace Agora.ReportDesk.Documents.DrillThrough
{
	public enum ReportDeskMetaEntryFilterAction: int
	{
		None=0,
		Equal=1,
		Between=2,
		NotEqual=3,
		LessThan=4,
		LessThanOrEqualTo=5,
		GreaterThan=6,
		GreaterThanEqualTo=7,
		Like=8,
		NotLike=9
	};
}
