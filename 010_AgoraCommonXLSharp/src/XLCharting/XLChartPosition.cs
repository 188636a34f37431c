using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// Position and size of a chart element, in pixels of the chart.
    /// </summary>
    public class XLChartPosition
    {
        internal XLChartPosition()
        {
        }

        public int X { get; internal set; }
        public int Y { get; internal set; }
        public int Width { get; internal set; }
        public int Height { get; internal set; }
    }
}
