/*
 * Holds a scatter chart's settings, including bubble options: a size ratio, a bubble flag,
 * negative-bubble display and the bubble type. Values are filled through internal setters.
 */
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.XLCharting.ChartTypes
{
    public class XLChartTypeScatter : XLChartTypeBase
    {
        private int _bubbleSizeRatio;
        private bool _isBubbles;
        private bool _hasShadows;
        private bool _showNegativeBubbles;
        /// <summary>
        /// Starts as Area, so the bubble type reads Area until a setter assigns another value, even
        /// when IsBubbles is false.
        /// </summary>
        private XLChartScatterBubbleTypes _bubbleType = XLChartScatterBubbleTypes.Area;

        /// <summary>
        /// Fixes Type to Scatter.
        /// </summary>
        internal XLChartTypeScatter() : base(XLChartTypes.Scatter)
        {
        }
        public XLChartScatterBubbleTypes BubbleType
        {
            get { return _bubbleType; }
            internal set { _bubbleType = value; }
        }
        public bool ShowNegativeBubbles
        {
            get { return _showNegativeBubbles; }
            internal set { _showNegativeBubbles = value; }
        }
        public bool HasShadows
        {
            get { return _hasShadows; }
            internal set { _hasShadows = value; }
        }
        public bool IsBubbles
        {
            get { return _isBubbles; }
            internal set { _isBubbles = value; }
        }
        public int BubbleSizeRatio
        {
            get { return _bubbleSizeRatio; }
            internal set { _bubbleSizeRatio = value; }
        }
    }
}
