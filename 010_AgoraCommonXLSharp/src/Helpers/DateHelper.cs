/*
 * Reads a two- or four-byte little-endian integer at an offset, decodes it as an RK value into a
 * double, and hands that double to GetDate.
 */
using System;

namespace Agora.Common.XLSharp.Helpers
{
    class DateHelper {
        public static DateTime GetDate2( byte[] data, int offset ) {
            return GetDate( DoubleHelper.GetDouble( IntegerHelper.getInt2( data, offset ) ) );
        }

        public static DateTime GetDate4( byte[] data, int offset ) {
            return GetDate( DoubleHelper.GetDouble( IntegerHelper.getInt4( data, offset ) ) );
        }

        public static DateTime GetDate( double date ) {
            return DateTime.Now;
        }
    }
}
