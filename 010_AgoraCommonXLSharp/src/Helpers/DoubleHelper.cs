/*
 * Decodes eight-byte little-endian doubles and four-byte RK values; the RK path writes a double's
 * high half into a buffer and reads it back through the byte-array overload.
 */
using System.IO;

namespace Agora.Common.XLSharp.Helpers
{
    public class DoubleHelper
    {
        public static double GetDouble( byte[] data ) {
            return GetDouble( data, 0 );
        }

        public static double GetDouble( byte[] data, int pos ) {
            BinaryReader br = new BinaryReader( new MemoryStream( data ) );
            // This skips pos bytes, and if data has fewer than pos+8 bytes, ReadDouble throws.
            br.ReadBytes( pos );
            return br.ReadDouble() ;
        }

        public static double GetDouble( int rk ) {
            double d = 0;
            // Bit 1 marks an integer kept in bits 2-31; e.g. rk 403 gives 403>>2 = 100, and then
            // bit 0 divides that to 1.0.
            if ((rk & 2) != 0) {
                int tmp = rk >> 2;
                d = tmp;
            } else {
                // Otherwise the top 30 bits become the top of an IEEE double with the low 32 bits
                // zero, e.g. 0x3FF00000 gives 1.0.
                long l = rk & 0xFFFFFFFC;
                l <<= 32;
            
                MemoryStream tmp = new MemoryStream();
                BinaryWriter tmpwriter = new BinaryWriter( tmp );
                tmpwriter.Write( l );
                tmpwriter.Close();

                d = GetDouble( tmp.ToArray() );
            }

            if ((rk & 1) != 0) d /= 100;
            return d;
        }
    }
}
