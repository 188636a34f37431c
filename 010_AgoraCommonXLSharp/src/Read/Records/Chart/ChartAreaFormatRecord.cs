/*
 * Decodes a chart fill record once, in the constructor, into read-only properties: two RGB
 * colours, a pattern number, two flag bits and, for BIFF8 data long enough to hold them, two
 * palette indices.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The fill of a chart area: colours, pattern and whether it is automatic.
    /// </summary>
    internal class ChartAreaFormatRecord : BiffBaseRecord
    {
        public ChartAreaFormatRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            byte[] d = Record.Data;
            // Bytes 0 to 2 and 4 to 6 hold red, green and blue; bytes 3 and 7 are skipped, so both
            // colours come out fully opaque.
            ForegroundColour = Color.FromArgb(d[0], d[1], d[2]);
            BackgroundColour = Color.FromArgb(d[4], d[5], d[6]);
            Pattern = IntegerHelper.getInt2(d, 8);
            // Both flags test bits 0 and 1 of the same word at offset 10; a word of 0x0003 sets
            // both.
            IsAutomaticFormat = (IntegerHelper.getInt2(d, 10) & 0x1) != 0;
            IsInvertNeg = (IntegerHelper.getInt2(d, 10) & 0x2) != 0;
            // Each index is 0 when the data is not BIFF8 or is too short to hold it.
            ForegroundColourIndex = isBiff8 && d.Length >= 14 ? IntegerHelper.getInt2(d, 12) : 0;
            BackgroundColourIndex = isBiff8 && d.Length >= 16 ? IntegerHelper.getInt2(d, 14) : 0;
        }

        public Color ForegroundColour { get; private set; }
        public Color BackgroundColour { get; private set; }
        public int Pattern { get; private set; }
        public bool IsAutomaticFormat { get; private set; }
        public bool IsInvertNeg { get; private set; }
        public int ForegroundColourIndex { get; private set; }
        public int BackgroundColourIndex { get; private set; }
    }
}
