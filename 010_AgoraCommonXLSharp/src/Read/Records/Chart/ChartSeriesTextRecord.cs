using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The text of a series title or chart text.
    /// </summary>
    internal class ChartSeriesTextRecord : BiffBaseRecord
    {
        public ChartSeriesTextRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Value = ReadText(d);
        }

        public string Value { get; private set; }

        /// <summary>
        /// Two reserved bytes, the character count, then a flag byte (1 for two-byte characters)
        /// and the characters.
        /// </summary>
        private static string ReadText(byte[] d)
        {
            int length = d[2];
            if ((d[3] & 0x01) != 0)
                return StringHelper.getUnicodeString(d, 4, length);
            return StringHelper.getASCIIString(d, 4, length);
        }
    }
}
