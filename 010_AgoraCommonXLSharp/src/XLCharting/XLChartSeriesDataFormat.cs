/*
 * Holds the format of a whole series or of one of its points. Every sub-format starts null until
 * the library sets it, so a reader must expect any of them to be missing.
 */
using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// The format of a series or of one of its points.
    /// </summary>
    public class XLChartSeriesDataFormat
    {
        internal XLChartSeriesDataFormat()
        {
        }

        /// <summary>
        /// The three numbers all default to 0, so an unset instance cannot be told apart from one
        /// set for point 0 of series 0.
        /// </summary>
        public int PointNumber { get; internal set; }
        public int SeriesIndex { get; internal set; }
        public int SeriesNumber { get; internal set; }
        public XLChartAreaFormat AreaFormat { get; internal set; }
        public XLChartLineFormat LineFormat { get; internal set; }
        public XLChartMarkerFormat MarkerFormat { get; internal set; }
        public XLChartPieFormat PieFormat { get; internal set; }
        public XLChartAttachMarkerFormat AttachedMarker { get; internal set; }
        public XLChartSeriesFormat SeriesFormat { get; internal set; }
    }
}
