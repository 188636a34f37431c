using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// The format of one series' entry in the legend.
    /// </summary>
    public class XLChartLegendException
    {
        internal XLChartLegendException()
        {
        }

        private XLChartText _textFormat = new XLChartText();
        public XLChartText TextFormat { get { return _textFormat; } }
    }
}
