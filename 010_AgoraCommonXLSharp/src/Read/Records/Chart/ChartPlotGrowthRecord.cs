using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// How fonts scale with the plot area.
    /// </summary>
    internal class ChartPlotGrowthRecord : BiffBaseRecord
    {
        public ChartPlotGrowthRecord(BiffRecord record) : base(record)
        {
        }

    }
}
