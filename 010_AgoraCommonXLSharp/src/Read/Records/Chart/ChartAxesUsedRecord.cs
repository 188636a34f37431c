/*
 * Stores the 16-bit value at offset 0 of the record data as the chart's axis group count.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The number of axis groups of the chart.
    /// </summary>
    internal class ChartAxesUsedRecord : BiffBaseRecord
    {
        public ChartAxesUsedRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Count = IntegerHelper.getInt2(d, 0);
        }

        public int Count { get; private set; }
    }
}
