/*
 * Holds a bar chart's settings: direction, percentage and stacking flags, shadows, and two integer
 * spacing values. The object is built and filled only inside the assembly, and its kind is fixed
 * to Bar by the base constructor.
 */
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public class XLChartTypeBar : XLChartTypeBase
    {
        private bool _isHorizontal;
        private bool _isShowPercentage;
        private bool _isStacked;
        private bool _hasShadows;
        /// <summary>
        /// Gap and Overlap start at 0 and are stored as given, with no range check here.
        /// </summary>
        private int _gap;
        private int _overlap;

        /// <summary>
        /// Fixes Type to Bar.
        /// </summary>
        internal XLChartTypeBar() : base(XLChartTypes.Bar)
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
        public bool IsHorizontal
        {
            get { return _isHorizontal; }
            internal set { _isHorizontal = value; }
        }
        public int Overlap
        {
            get { return _overlap; }
            internal set { _overlap = value; }
        }
        public int Gap
        {
            get { return _gap; }
            internal set { _gap = value; }
        }
    }
}
