/*
 * Pairs a line format with an area format to describe a chart frame.
 */
namespace Agora.Common.XLSharp.XLCharting.Formats
{
    public class XLChartFrameFormat
    {
        /// <summary>
        /// Both formats are created up front, so they are non-null unless a setter replaces them
        /// with null.
        /// </summary>
        private XLChartLineFormat _lineFormat = new XLChartLineFormat();
        private XLChartAreaFormat _areaFormat = new XLChartAreaFormat();

        internal XLChartFrameFormat()
        {
        }

        public XLChartLineFormat LineFormat
        {
            get { return _lineFormat; }
            internal set { _lineFormat = value; }
        }
        public XLChartAreaFormat AreaFormat
        {
            get { return _areaFormat; }
            internal set { _areaFormat = value; }
        }
    }
}
