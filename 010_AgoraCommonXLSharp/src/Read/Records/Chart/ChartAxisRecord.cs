/*
 * Reads the axis kind from the 16-bit word at offset 0; the enum cast keeps any number, including
 * one with no named XLChartAxisTypes member.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// An axis and its kind.
    /// </summary>
    internal class ChartAxisRecord : BiffBaseRecord
    {
        public ChartAxisRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            AxisType = (XLChartAxisTypes)IntegerHelper.getInt2(d, 0);
        }

        public XLChartAxisTypes AxisType { get; private set; }
    }
}
