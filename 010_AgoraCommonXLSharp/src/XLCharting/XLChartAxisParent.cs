/*
 * Groups what belongs to one axis group of a chart. Its lists and its frame and position objects
 * are created with the instance and have no setters, so they are filled in place rather than
 * replaced.
 */
using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// An axis group of a chart (primary or secondary): its chart types, axes, drop bars, plot frame and place.
    /// </summary>
    public class XLChartAxisParent
    {
        internal XLChartAxisParent()
        {
        }

        /// <summary>
        /// AxisIndex is the only property with a setter here, and it defaults to 0.
        /// </summary>
        public int AxisIndex { get; internal set; }
        private List<XLChartTypeBase> _chartTypes = new List<XLChartTypeBase>();
        private List<XLChartAxisFormat> _axisFormats = new List<XLChartAxisFormat>();
        private List<XLChartDropBar> _dropBars = new List<XLChartDropBar>();
        private XLChartFrameFormat _frameFormat = new XLChartFrameFormat();
        private XLChartPosition _position = new XLChartPosition();
        /// <summary>
        /// The getters return the live lists, so items added by any holder are seen by all; none of
        /// them is ever null.
        /// </summary>
        public List<XLChartTypeBase> ChartTypes { get { return _chartTypes; } }
        public List<XLChartAxisFormat> AxisFormats { get { return _axisFormats; } }
        public List<XLChartDropBar> DropBars { get { return _dropBars; } }
        public XLChartFrameFormat FrameFormat { get { return _frameFormat; } }
        public XLChartPosition Position { get { return _position; } }
    }
}
