/*
 * Decodes a chart text record: an RGB colour, four 32-bit placement values, one flag bit, and a
 * rotation that is read only from BIFF8 data at least 32 bytes long.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A text of the chart: alignment, colour, place in 1/4000 of the chart, and rotation.
    /// </summary>
    internal class ChartTextRecord : BiffBaseRecord
    {
        public ChartTextRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            byte[] d = Record.Data;
            // Bytes 0 to 3 are skipped and byte 7 is not read, so the colour is fully opaque.
            Colour = Color.FromArgb(d[4], d[5], d[6]);
            X = IntegerHelper.getInt4(d, 8);
            Y = IntegerHelper.getInt4(d, 12);
            Width = IntegerHelper.getInt4(d, 16);
            Height = IntegerHelper.getInt4(d, 20);
            // IsGenerated tests only bit 5 (0x20) of the word at offset 24.
            IsGenerated = (IntegerHelper.getInt2(d, 24) & 0x20) != 0;
            // Rotation is 0 for BIFF5/7 data and for records shorter than 32 bytes.
            TextRotation = isBiff8 && d.Length >= 32 ? IntegerHelper.getInt2(d, 30) : 0;
        }

        public Color Colour { get; private set; }
        public int X { get; private set; }
        public int Y { get; private set; }
        public int Width { get; private set; }
        public int Height { get; private set; }
        public bool IsGenerated { get; private set; }
        public int TextRotation { get; private set; }
    }
}
