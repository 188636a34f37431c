using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// A text of a chart (title, label, legend entry): its text, font, colour, rotation and place.
    /// </summary>
    public class XLChartText
    {
        internal XLChartText()
        {
        }

        public string Text { get; internal set; }
        public int FontIndex { get; internal set; }
        public XLChartObjectLinkTypes LinkType { get; internal set; }
        public Color Color { get; internal set; }
        public Color Background { get; internal set; }
        public int Rotation { get; internal set; }
        public bool IsGenerated { get; internal set; }
        private XLChartPosition _position = new XLChartPosition();
        public XLChartPosition Position { get { return _position; } }
    }
}
