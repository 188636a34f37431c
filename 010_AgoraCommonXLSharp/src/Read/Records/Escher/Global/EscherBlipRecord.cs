/*
 * Keeps the base header fields plus a blip type supplied by the caller; the constructor reads none
 * of the record's own bytes.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherBlipRecord.
	/// </summary>
	internal class EscherBlipRecord : EscherBaseRecord
	{
		private int _blipType;
		public EscherBlipRecord(int blipType, int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.Blip, length, version, offset, record, false)
		{
			this._blipType = blipType;
		}

		public int BlipType { get { return this._blipType; } }
	}
}
