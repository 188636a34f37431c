using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Which line of an axis the following line format applies to.
    /// </summary>
    internal class ChartAxisLineFormatRecord : BiffBaseRecord
    {
        public ChartAxisLineFormatRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            Format = (XLChartAxisLineFormat)IntegerHelper.getInt2(d, 0);
        }

        public XLChartAxisLineFormat Format { get; private set; }
    }
}
