/*
 * Gathers one chart series: lists of linked values for values, categories and bubble sizes, plus
 * formats for the series and its points. The lists are created empty with the instance, while the
 * title, chart-type index and legend format are set later by the library.
 */
using System.Collections.Generic;
using System.Drawing;
using Agora.Common.XLSharp.Read.Records.Chart;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;

namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// One series of a chart: the cells of its values, categories and bubble sizes, its title and formats.
    /// </summary>
    public class XLChartSeries
    {
        internal XLChartSeries()
        {
        }

        public string Title { get; internal set; }
        /// <summary>
        /// ChartTypeIndex defaults to 0, and Title and LegendException stay null until set, so
        /// callers must check for null before using them.
        /// </summary>
        public int ChartTypeIndex { get; internal set; }
        public XLChartLegendException LegendException { get; internal set; }
        private List<XLChartSeriesValue> _values = new List<XLChartSeriesValue>();
        private List<XLChartSeriesValue> _categories = new List<XLChartSeriesValue>();
        private List<XLChartSeriesValue> _bubbleRadius = new List<XLChartSeriesValue>();
        private List<XLChartSeriesDataFormat> _dataFormats = new List<XLChartSeriesDataFormat>();
        /// <summary>
        /// The lists are returned live and are never null, so a caller can enumerate them without a
        /// null check.
        /// </summary>
        public List<XLChartSeriesValue> Values { get { return _values; } }
        public List<XLChartSeriesValue> Categories { get { return _categories; } }
        public List<XLChartSeriesValue> BubbleRadius { get { return _bubbleRadius; } }
        public List<XLChartSeriesDataFormat> DataFormats { get { return _dataFormats; } }
    }
}
