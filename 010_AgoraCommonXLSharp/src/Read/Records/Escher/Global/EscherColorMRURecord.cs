/*
 * Wraps a ColorMRU record with only the base header fields; its contents are not parsed and no
 * children are read.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherColorMRURecord.
	/// </summary>
	internal class EscherColorMRURecord : EscherBaseRecord
	{
		public EscherColorMRURecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.ColorMRU, length, version, offset, record, false)
		{
		}
	}
}
