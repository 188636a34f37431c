using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The kind of lines drawn between series (drop, high-low, series lines).
    /// </summary>
    internal class ChartChartLineRecord : BiffBaseRecord
    {
        public ChartChartLineRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Lines = (XLChartStockLineTypes)IntegerHelper.getInt2(d, 0);
        }

        public XLChartStockLineTypes Lines { get; private set; }
    }
}
