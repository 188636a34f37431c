/*
 * Reads an axis group's index and the four 32-bit numbers that place its plot area, stored
 * unscaled exactly as read.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// An axis group: its index and the place of its plot area in 1/4000 of the chart.
    /// </summary>
    internal class ChartAxisParentRecord : BiffBaseRecord
    {
        public ChartAxisParentRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            AxisIndex = IntegerHelper.getInt2(d, 0);
            // X, Y, XLength and YLength follow the 2-byte index at offsets 2, 6, 10 and 14; an
            // XLength of 2000 spans half the chart width.
            X = IntegerHelper.getInt4(d, 2);
            Y = IntegerHelper.getInt4(d, 6);
            XLength = IntegerHelper.getInt4(d, 10);
            YLength = IntegerHelper.getInt4(d, 14);
        }

        public int AxisIndex { get; private set; }
        public int X { get; private set; }
        public int Y { get; private set; }
        public int XLength { get; private set; }
        public int YLength { get; private set; }
    }
}
