/*
 * Describes a chart's legend. Its position and frame objects exist from construction and are
 * filled in place, and IsVisible starts false until the library sets it.
 */
using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// The legend of a chart: whether it shows, its place and frame.
    /// </summary>
    public class XLChartLegend
    {
        internal XLChartLegend()
        {
        }

        public bool IsVisible { get; internal set; }
        private XLChartPosition _position = new XLChartPosition();
        private XLChartFrameFormat _frameFormat = new XLChartFrameFormat();
        /// <summary>
        /// Position and FrameFormat are never null and cannot be replaced, only changed through
        /// their own setters.
        /// </summary>
        public XLChartPosition Position { get { return _position; } }
        public XLChartFrameFormat FrameFormat { get { return _frameFormat; } }
    }
}
