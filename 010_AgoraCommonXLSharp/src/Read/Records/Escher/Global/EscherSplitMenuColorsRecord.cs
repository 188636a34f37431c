/*
 * Wraps a SplitMenuColors record with only the base header fields; its contents are not parsed and
 * no children are read.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherSplitMenuColorsRecord.
	/// </summary>
	internal class EscherSplitMenuColorsRecord : EscherBaseRecord
	{
		public EscherSplitMenuColorsRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.SplitMenuColors, length, version, offset, record, false)
		{
		}
	}
}
