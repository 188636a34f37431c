/*
 * Turns four 32-bit fixed-point numbers into whole points by shifting out their 16 fraction bits.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Place and size of the chart, in points as 16.16 fixed-point numbers.
    /// </summary>
    internal class ChartRecord : BiffBaseRecord
    {
        public ChartRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            // The arithmetic shift drops the fraction, so 0x00488000 (72.5) gives 72, and negative
            // values round down.
            X = IntegerHelper.getInt4(d, 0) >> 16;
            Y = IntegerHelper.getInt4(d, 4) >> 16;
            Width = IntegerHelper.getInt4(d, 8) >> 16;
            Height = IntegerHelper.getInt4(d, 12) >> 16;
        }

        public int X { get; private set; }
        public int Y { get; private set; }
        public int Width { get; private set; }
        public int Height { get; private set; }
    }
}
