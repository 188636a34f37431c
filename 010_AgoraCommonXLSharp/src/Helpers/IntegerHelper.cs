/*
 * Assembles little-endian integers from byte arrays: two bytes as a signed short or as an int from
 * 0 to 65535, and four bytes as an int built from two such halves.
 */
namespace Agora.Common.XLSharp.Helpers
{
    public class IntegerHelper
    {
        public static short getShort( byte[] data ) {
            return getShort( data, 0 );
        }

        public static short getShort( byte[] data, int offset ) {
            short i1 = ( short )(data[offset+0] & 0xff);
            short i2 = ( short )(data[offset+1] & 0xff);

            // Bytes FF FF give -1 here, unlike getInt2, which gives 65535.
            return ( short )((i2 << 8) | i1);
        }

        public static int getInt2( byte[] data ) {
            return getInt2( data, 0 );
        }

        public static int getInt2( byte[] data, int offset ) {
            return getInt( data[offset+0], data[offset+1] );
        }

        public static int getInt4( byte[] data ) {
            return getInt4( data, 0 );
        }

        public static int getInt4( byte[] data, int offset ) {
            return getInt( data[offset + 0], data[offset + 1], data[offset + 2], data[offset + 3] );
        }

        public static int getInt( byte b1, byte b2 ) {
            
            return ((b2 & 0xff) << 8) | ((b1 & 0xff) );
        }

        public static int getInt( byte b1, byte b2, byte b3, byte b4 ) {
            // Bytes 01 02 03 04 give 0x04030201; a high byte of 0x80 or more makes the result
            // negative.
            return (getInt( b3, b4 ) << 16) | getInt( b1, b2 );
        }
    }
}
