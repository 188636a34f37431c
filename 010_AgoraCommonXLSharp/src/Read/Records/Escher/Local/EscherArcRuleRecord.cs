/*
 * Wraps an ArcRule record with only the base header fields; its contents are not parsed and no
 * children are read.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
	/// <summary>
	/// Summary description for EscherArcRuleRecord.
	/// </summary>
	internal class EscherArcRuleRecord : EscherBaseRecord
	{
		public EscherArcRuleRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.ArcRule, length, version, offset, record, false)
		{
		}
	}
}
