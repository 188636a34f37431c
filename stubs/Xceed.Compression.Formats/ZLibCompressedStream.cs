// Stand-in for Xceed's Compression.Formats library (a commercial component that can't be had): the
// zlib decompression that 027's Excel importer calls, handed on to DotNetZip's zlib stream.
namespace Xceed.Compression.Formats
{
	public class ZLibCompressedStream
	{
		public static byte[] Decompress(byte[] buffer)
		{
			return Ionic.Zlib.ZlibStream.UncompressBuffer(buffer);
		}
	}

	public class Licenser
	{
		/// <summary>The component's licence key, which the callers set before use.</summary>
		public static string LicenseKey { get; set; }
	}
}
