using ICSharpCode.SharpZipLib.Zip;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// A zip entry with the bytes that are written for it.
	/// </summary>
	public class ZipEntryBytes
	{
		private readonly byte[] _bytes;
		private readonly ZipEntry _zipEntry;

		public ZipEntryBytes(byte[] bytes, ZipEntry zipEntry)
		{
			_bytes = bytes;
			_zipEntry = zipEntry;
		}

		public byte[] Bytes
		{
			get { return _bytes; }
		}

		public ZipEntry ZipEntry
		{
			get { return _zipEntry; }
		}
	}

}
