/*
 * Reads strings stored as a two-byte character count, an option byte and the characters, either
 * UTF-16LE or one byte each; the overloads default the offset to zero or drop the count.
 */
using System.Text;

namespace Agora.Common.XLSharp.Helpers
{
    public class StringHelper
    {
        public static string getASCIIString( byte[] data ) {
            return getASCIIString( data, 0, data.Length );
        }

        public static string getASCIIString( byte[] data, int offset, int length ) {
            return Encoding.ASCII.GetString( data, offset, length );
        }

        public static string getUnicodeString( byte[] data ) {
            // An odd trailing byte is dropped, because the count is data.Length/2 characters.
            return getUnicodeString( data, 0, data.Length/2 );
        }

        public static string getUnicodeString( byte[] data, int offset, int length ) {
            return Encoding.Unicode.GetString( data, offset, length*2 );
        }

        public static string getString( byte[] data ) {
            int tmp = 0;
            return getString( data, ref tmp );
        }

        public static string getString( byte[] data, ref int length ) {
            return getString( data, 0, ref length );
        }

        public static string getString( byte[] data, int offset ) {
            int tmp = 0;
            return getString( data, offset, ref tmp );
        }

        public static string getString( byte[] data, int offset, ref int length ) {
            // The count is in characters and overwrites whatever length held; e.g. 03 00 00 41 42
            // 43 gives length 3 and "ABC".
            length = IntegerHelper.getInt2( data, offset );
            // Only an option byte of exactly 1 selects two bytes per character.
            if (data[offset+2] == 1) {
                return getUnicodeString( data, offset + 3, length );
            } else {
                return getASCIIString( data, offset + 3, length );
            }
        }
    }
}
