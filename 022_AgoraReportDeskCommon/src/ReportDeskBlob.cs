/*
 * Holds a binary payload with a category, a media kind and an integer tag, in the form it is
 * stored in the database. The media kind decides whether bytes are zlib-compressed as they are set
 * and decompressed in GetBinaryData; all other kinds pass through unchanged. Instances are loaded
 * from a data reader or a DataRow, written to a DataRow, or cloned with CreateCopy. BlobID is
 * write-once from -1.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Resources;
using Ionic.Zlib;

namespace Agora.ReportDesk.Common
{
	public sealed class ReportDeskBlob
	{
		/// <summary>
		/// These numbers are stored in the Media column. Only the two Streaming kinds make this
		/// class compress; the Compressed and Uncompressed kinds keep the bytes exactly as given.
		/// </summary>
		public enum MediaTypes {CompressedBuffer=1, CompressedFile=0, UncompressedBuffer=3, UncompressedFile=2, StreamingCompressedFile=4, StreamingCompressedBuffer=5};
		public const string DBCOL_Category = "Category";
		public const string DBCOL_BlobID = "BlobID";
		public const string DBCOL_FileSize = "FileSize";
		public const string DBCOL_Other = "Other";
		public const string DBCOL_Media = "Media";
		public const string DBCOL_BinaryData = "BinaryData";

		private int _category;
		/// <summary>
		/// -1 marks an unassigned ID; the setter accepts a value only while it is still -1.
		/// </summary>
		private int _blobID = -1;
		private int _other;
		private MediaTypes _media;
		private byte[] _binaryData;
		
		private ReportDeskBlob()
		{
		}

		public ReportDeskBlob(int category, MediaTypes media, byte[] binaryData, int other)
		{
			_category = category;
			_other = other;
			SetBinaryData(media,binaryData);
		}

		public int Category
		{
			get {return _category;}
			set {_category = value;}
		}

		public int BlobID
		{
			get {return _blobID;}
			set 
			{
				if(_blobID==-1)
					_blobID=value;
			}
		}

		/// <summary>
		/// Reports the stored length, which for Streaming kinds is the compressed size, not the
		/// original size.
		/// </summary>
		public int FileSize
		{
			get{
				return _binaryData.Length;
			}
		}

		public MediaTypes Media
		{
			get{return _media;}
		}

		public int Other
		{
			get{return _other;}
		}

		public void SetBinaryData(MediaTypes media, byte[] binaryData)
		{
			_media = media;
			switch (_media)
			{
				case MediaTypes.CompressedBuffer:
				case MediaTypes.CompressedFile:
					_binaryData = binaryData;
					break;
				case MediaTypes.StreamingCompressedFile:
				case MediaTypes.StreamingCompressedBuffer:
					// Compression happens once, here. PopulateFrom stores database bytes without
					// recompressing them.
					_binaryData = ZlibStream.CompressBuffer(binaryData);
					break;
				case MediaTypes.UncompressedBuffer:
				case MediaTypes.UncompressedFile:
					_binaryData = binaryData;
					break;
				default:
					break;
			}
		}

		public static ReportDeskBlob FromDataRow(DataRow row)
		{
			ReportDeskBlob blob = new ReportDeskBlob();
			blob.PopulateFrom(row);
			return blob;
		}

		public static ReportDeskBlob FromDataReader(IDataReader reader)
		{
			ReportDeskBlob blob = new ReportDeskBlob();
			blob.PopulateFrom(reader);
			return blob;
		}

		public ReportDeskBlob CreateCopy()
		{
			ReportDeskBlob copy = new ReportDeskBlob();
			copy._category = _category;
			copy._media = _media;
			// The byte array is cloned so the copy does not share data. BlobID is not copied, so
			// the copy starts at -1 and can be given a new ID.
			copy._binaryData = _binaryData.Clone() as byte[];
			copy._other = _other;
			return copy;
		}

		public void PopulateFrom(IDataReader reader)
		{
			_category = int.Parse(reader[DBCOL_Category].ToString());
			_blobID = int.Parse(reader[DBCOL_BlobID].ToString());
			// Bytes are taken in their stored form; media is parsed through short.Parse from the
			// numeric column.
			_binaryData = (byte[])reader[DBCOL_BinaryData];
			_media = (MediaTypes)short.Parse(reader[DBCOL_Media].ToString());
			_other = int.Parse(reader[DBCOL_Other].ToString());
		}

		public void PopulateFrom(DataRow row)
		{
			_category = int.Parse(row[DBCOL_Category].ToString());
			_blobID = int.Parse(row[DBCOL_BlobID].ToString());
			_binaryData = (byte[])row[DBCOL_BinaryData];
			_media = (MediaTypes)short.Parse(row[DBCOL_Media].ToString());
			_other = int.Parse(row[DBCOL_Other].ToString());
		}

		public void PopulateTo(DataRow row)
		{
			row[DBCOL_Category] = _category;
			// FileSize is derived from the stored bytes. BlobID is not written to the row.
			row[DBCOL_FileSize] = _binaryData.Length;
			row[DBCOL_Media] = (int)_media;
			row[DBCOL_Other] = _other;
			row[DBCOL_BinaryData] = _binaryData;
		}

		public byte[] GetBinaryData(string secPassword)
		{
			// Throws unless the caller passes the fixed string constant, before any data is
			// returned.
			if(!secPassword.Equals("BLOB_SECURITY_PASSWORD_PLACEHOLDER"))
				throw new Exception("Invalid Blob Data Security Password");
			switch (_media)
			{
				case MediaTypes.CompressedBuffer:
				case MediaTypes.CompressedFile:
					// Non-streaming kinds return the internal array itself, so changes made by the
					// caller also change this blob.
					return _binaryData;
				case MediaTypes.StreamingCompressedFile:
				case MediaTypes.StreamingCompressedBuffer:
					return ZlibStream.UncompressBuffer(_binaryData);
				case MediaTypes.UncompressedBuffer:
				case MediaTypes.UncompressedFile:
					return _binaryData;
				default:
					// A media value outside the enum yields an empty array.
					return new byte[0];
			}
		}
	}
}
