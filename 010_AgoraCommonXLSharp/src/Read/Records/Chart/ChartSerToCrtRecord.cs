/*
 * Stores the 16-bit value at offset 0 as the index of the chart group that draws the series.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The chart group a series is drawn in.
    /// </summary>
    internal class ChartSerToCrtRecord : BiffBaseRecord
    {
        public ChartSerToCrtRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Index = IntegerHelper.getInt2(d, 0);
        }

        public int Index { get; private set; }
    }
}
