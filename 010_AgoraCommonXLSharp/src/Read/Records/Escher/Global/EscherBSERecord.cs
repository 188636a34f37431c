/*
 * Reads the header of a blip store entry from the record bytes at Offset: the Windows and Mac blip
 * types, a 16-byte identifier, a tag, the blip size and its reference count. Passing false to the
 * base means no children are read. The public constants pair each image kind with a number and a
 * compressed flag.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherBSERecord.
	/// </summary>
	public class EscherBSERecord : EscherBaseRecord
	{
		public const int ImagePNGOffset = 61;
		public const int ImageWMFOffset = 94;
		public const int ImagePictOffset = 94;
		public const int ImageJpegOffset = 61;
		public const int ImageEMFOffset = 94;
		public const int ImageDIBOffset = 61;

		public const bool ImagePNGCompressed = false;
		public const bool ImageWMFCompressed = true;
		public const bool ImagePictCompressed = true;
		public const bool ImageJpegCompressed = false;
		public const bool ImageEMFCompressed = true;
		public const bool ImageDIBCompressed = false;

		private int _tag;
		private int _size;
		private int _refCount;
		private XLBlipTypes _windowsBlipType = XLBlipTypes.Unknown;
		private XLBlipTypes _macBlipType = XLBlipTypes.Unknown;
		private byte[] _blipID = new byte[16];

		public EscherBSERecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.BSE, length, version, offset, record, false)
		{
			// Fields are read in sequence as pos advances by each width (1, 1, 16, 2, 4, 4), so
			// the entry takes 28 bytes from Offset.
			int pos = this.Offset;
			this._windowsBlipType = (XLBlipTypes)(record.Data[pos]); pos++;
			this._macBlipType = (XLBlipTypes)(record.Data[pos]); pos++;
			for(int i = 0; i < 16; i++)
			{ 
				this._blipID[i] = record.Data[pos]; pos++;
			}
			this._tag = IntegerHelper.getInt2(record.Data, pos); pos += 2;
			this._size = IntegerHelper.getInt4(record.Data, pos); pos += 4;
			this._refCount = IntegerHelper.getInt4(record.Data, pos); pos += 4;
		}

		public int BlipReferenceCount { get { return this._refCount; } }
		public int BlipSize { get { return this._size; } }
		/// <summary>
		/// Returns the record's own array rather than a copy, so a caller that changes it changes
		/// this record.
		/// </summary>
		public byte[] BlipID { get { return this._blipID; } }
		public XLBlipTypes WindowsBlipType { get { return this._windowsBlipType; } }
		public XLBlipTypes MacBlipType { get { return this._macBlipType; } }
	}
}
