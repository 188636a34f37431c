/*
 * Holds six on/off flags for what a chart's data marker or label shows, plus a smoothed-line flag.
 * All start false and are changed only through internal setters.
 */
namespace Agora.Common.XLSharp.XLCharting.Formats
{
    public class XLChartAttachMarkerFormat
    {
        private bool _isShowValue;
        private bool _isShowPercent;
        private bool _isShowLabelPercent;
        private bool _isSmoothedLine;
        private bool _isShowLabel;
        private bool _isShowBubbleSized;

        /// <summary>
        /// Internal, so instances come only from code in this assembly; a new object has every flag
        /// off.
        /// </summary>
        internal XLChartAttachMarkerFormat()
        {
        }

        public bool IsShowValue
        {
            get { return _isShowValue; }
            internal set { _isShowValue = value; }
        }
        public bool IsShowPercent
        {
            get { return _isShowPercent; }
            internal set { _isShowPercent = value; }
        }
        public bool IsShowLabelPercent
        {
            get { return _isShowLabelPercent; }
            internal set { _isShowLabelPercent = value; }
        }
        public bool IsSmoothedLine
        {
            get { return _isSmoothedLine; }
            internal set { _isSmoothedLine = value; }
        }
        public bool IsShowLabel
        {
            get { return _isShowLabel; }
            internal set { _isShowLabel = value; }
        }
        public bool IsShowBubbleSized
        {
            get { return _isShowBubbleSized; }
            internal set { _isShowBubbleSized = value; }
        }
    }
}
