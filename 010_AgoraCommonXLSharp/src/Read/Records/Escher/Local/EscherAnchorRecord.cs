/*
 * Wraps an Anchor record with only the base header fields; its contents are not parsed and no
 * children are read.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
	/// <summary>
	/// Summary description for EscherAnchorRecord.
	/// </summary>
	internal class EscherAnchorRecord : EscherBaseRecord
	{
		public EscherAnchorRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.Anchor, length, version, offset, record, false)
		{
		}
	}
}
