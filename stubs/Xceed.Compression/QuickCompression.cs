// Stand-in for Xceed.Compression's QuickCompression: compresses a byte array in one call, handing
// the work to the framework's DeflateStream.
using System.IO;
using System.IO.Compression;

namespace Xceed.Compression
{
    public static class QuickCompression
    {
        public static byte[] Compress(byte[] buffer)
        {
            using (var Output = new MemoryStream())
            {
                using (var Deflate = new DeflateStream(Output, CompressionLevel.Optimal, true))
                    Deflate.Write(buffer, 0, buffer.Length);
                return Output.ToArray();
            }
        }

        public static byte[] Decompress(byte[] buffer)
        {
            using (var Input = new DeflateStream(new MemoryStream(buffer), CompressionMode.Decompress))
            using (var Output = new MemoryStream())
            {
                Input.CopyTo(Output);
                return Output.ToArray();
            }
        }
    }
}
