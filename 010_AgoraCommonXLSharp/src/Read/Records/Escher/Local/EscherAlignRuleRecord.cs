/*
 * Wraps an AlignRule record with only the base header fields; its contents are not parsed and no
 * children are read.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
	/// <summary>
	/// Summary description for EscherAlignRuleRecord.
	/// </summary>
	internal class EscherAlignRuleRecord : EscherBaseRecord
	{
		public EscherAlignRuleRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.AlignRule, length, version, offset, record, false)
		{
		}
	}
}
