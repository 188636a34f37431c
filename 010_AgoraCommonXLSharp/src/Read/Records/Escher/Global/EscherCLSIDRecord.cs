/*
 * Wraps a CLSID record with only the base header fields; its contents are not parsed and no
 * children are read.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherCLSIDRecord.
	/// </summary>
	internal class EscherCLSIDRecord : EscherBaseRecord
	{
		public EscherCLSIDRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.CLSID, length, version, offset, record, false)
		{
		}
	}
}
