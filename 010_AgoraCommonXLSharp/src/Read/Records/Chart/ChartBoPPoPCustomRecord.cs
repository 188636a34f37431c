using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The custom split of a bar-of-pie or pie-of-pie chart.
    /// </summary>
    internal class ChartBoPPoPCustomRecord : BiffBaseRecord
    {
        public ChartBoPPoPCustomRecord(BiffRecord record) : base(record)
        {
        }

    }
}
