using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// An up or down bar of a line or stock chart.
    /// </summary>
    public class XLChartDropBar
    {
        internal XLChartDropBar()
        {
            AreaFormat = new XLChartAreaFormat();
            LineFormat = new XLChartLineFormat();
        }

        public int Gap { get; internal set; }
        public XLChartAreaFormat AreaFormat { get; internal set; }
        public XLChartLineFormat LineFormat { get; internal set; }
    }
}
