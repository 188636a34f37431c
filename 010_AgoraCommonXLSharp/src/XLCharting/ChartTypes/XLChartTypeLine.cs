/*
 * Holds a line chart's percentage, stacking and shadow flags on top of the shared chart-type
 * settings. All flags start false.
 */
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public class XLChartTypeLine : XLChartTypeBase
    {
        private bool _isShowPercentage;
        private bool _isStacked;
        private bool _hasShadows;

        /// <summary>
        /// Fixes Type to Line.
        /// </summary>
        internal XLChartTypeLine() : base(XLChartTypes.Line)
        {
        }
        public bool HasShadows
        {
            get { return _hasShadows; }
            internal set { _hasShadows = value; }
        }
        public bool IsStacked
        {
            get { return _isStacked; }
            internal set { _isStacked = value; }
        }
        public bool IsShowPercentage
        {
            get { return _isShowPercentage; }
            internal set { _isShowPercentage = value; }
        }
    }
}
