/*
 * Holds a pie chart's start angle, donut size, distance, shadow and leader-line settings. The
 * assembly sets them through internal setters after construction.
 */
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public class XLChartTypePie : XLChartTypeBase
    {
        /// <summary>
        /// The angle, donut size and distance start at 0 and are stored as given, with no range
        /// check here.
        /// </summary>
        private int _angleStart;
        private int _donutSize;
        private bool _hasShadow;
        private bool _showLeaderLines;
        private int _distance;

        /// <summary>
        /// Fixes Type to Pie.
        /// </summary>
        internal XLChartTypePie() : base(XLChartTypes.Pie)
        {
        }

        public int Distance
        {
            get { return _distance; }
            internal set { _distance = value; }
        }
        public int AngleStart
        {
            get { return _angleStart; }
            internal set { _angleStart = value; }
        }
        public int DonutSize
        {
            get { return _donutSize; }
            internal set { _donutSize = value; }
        }
        public bool ShowLeaderLines
        {
            get { return _showLeaderLines; }
            internal set { _showLeaderLines = value; }
        }
        public bool HasShadow
        {
            get { return _hasShadow; }
            internal set { _hasShadow = value; }
        }
    }
}
