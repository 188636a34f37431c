/*
 * Turns a parsed spreadsheet chart (its series references, axis groups, formats, legend and text
 * items) into a GSNet WinForms chart control that can be shown or exported as an image. ToChart
 * runs a fixed pipeline. InitalizeChart sizes the control and picks the library chart type from
 * the first recognised chart-type record. Annotations, series data, value ranges, axis formatting,
 * the legend and the 3D plot layout are then applied in that order. The data methods read each
 * point either from a literal value or from the worksheet cell it references, and keep running
 * minimum and maximum values in fields that axis formatting later uses to choose scales. Flags
 * such as _isStacked, _isPercentage and _isPie are set while the chart type is chosen and steer
 * how later steps compute ranges and values, so the step order inside ToChart matters.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using GraphicsServer.GSNet.Charting;
using GraphicsServer.GSNet.SeriesData;
using System.Drawing.Imaging;
using Agora.Common.ExcelNumberFormat;
using Agora.Common.XLSharp.Read.Records.Worksheet;
using Agora.Common.XLSharp.XLCharting.ChartTypes;
using Agora.Common.XLSharp.XLCharting.Formats;
using Agora.Common.XLSharp.XLDrawings;


using Agora.Common.XLSharp.XLCharting;

// ReSharper disable once CheckNamespace
namespace Agora.Common.XLSharp.XLCharting
{
    /// <summary>
    /// Chart shape on a worksheet. Its lists and properties hold the parsed chart records, which
    /// are filled through internal setters and the returned live lists before ToChart converts them
    /// into a chart control.
    /// </summary>
    public class XLChart : XLShapeBase
    {
        /// <summary>
        /// Passes XLShapeTypes.Chart to the base so the shape is recorded as a chart. Every chart
        /// part starts as an empty object or list and is populated afterwards through the exposed
        /// members.
        /// </summary>
        internal XLChart( XLWorksheet worksheet, BiffObjRecord objRecord)
            : base(XLShapeTypes.Chart, worksheet, objRecord)
        {
        }

        #region FIELDS

        /// <summary>
        /// Title text item. AddAnnotations either adds it as it is or, when IsGenerated is set and
        /// there is exactly one series, replaces its text with that series' title first.
        /// </summary>
        private XLChartText _chartTitle = new XLChartText();
        private XLChartPosition _chartLocation = new XLChartPosition();
        /// <summary>
        /// Parsed series. Each entry holds category, value and bubble-radius references, and each
        /// reference is either a literal Value or a sheet/row/column address that is looked up in
        /// the workbook when the chart is built.
        /// </summary>
        private List<XLChartSeries> _series = new List<XLChartSeries>();
        private XLChartLegend _legend = new XLChartLegend();
        /// <summary>
        /// Axis groups. Entry 0 supplies the plot rectangle and the primary axes, and entry 1 maps
        /// series to the secondary (prime) axes. Many methods index entry 0 directly, so at least
        /// one group must exist before ToChart is called.
        /// </summary>
        private List<XLChartAxisParent> _axisParents = new List<XLChartAxisParent>();
        /// <summary>
        /// Elevation, rotation and cluster settings. SetUp3D reads elevation and rotation, and the
        /// 3D bar branch of SetChartType reads the cluster flag.
        /// </summary>
        private XLChart3D _3D = new XLChart3D();
        private List<XLChartText> _annotations = new List<XLChartText>();
        /// <summary>
        /// Numbers used to name untitled series as "Series" + number. A series whose position has
        /// no entry here is named after its position instead.
        /// </summary>
        private List<int> _seriesIndexes = new List<int>();
        /// <summary>
        /// Chart frame format. Its area colour becomes the 2D plot background in InitalizeChart,
        /// and its line pattern decides whether ToChart draws an outer border.
        /// </summary>
        private XLChartFrameFormat _frameFormat = new XLChartFrameFormat();
        /// <summary>
        /// Fallback text settings. Its font index and colour are used for axis labels without a
        /// font, for annotations with font index 0, for generated titles and for the legend.
        /// </summary>
        private XLChartText _defaultText = new XLChartText();
        private bool _is3D = false;
        /// <summary>
        /// Running value ranges for the primary and secondary axes. They are reset in
        /// InitalizeChart, widened by the data methods, recomputed by FindMaxAndMinValues and read
        /// by both ApplyAxisFormatting overloads to choose axis limits and intervals.
        /// </summary>
        private double _primaryMinValue = 0;
        private double _primaryMaxValue = 0;
        private double _secondaryMinValue = 0;
        private double _secondaryMaxValue = 0;
        /// <summary>
        /// Set by SetChartType for stacked or percentage bar and area types, and cleared by
        /// InitalizeChart. They decide which branch FindMaxAndMinValues takes, and a set percentage
        /// flag gives the value axis a 0 to 100 scale with a percent label mask.
        /// </summary>
        private bool _isStacked = false;
        private bool _isPercentage = false;
        private bool _isStockChart = false;
        private bool _isBubbleChart = false;
        private XLChartStockLineTypes _stockChartType;
        /// <summary>
        /// Set by the pie overload of SetChartType. While it is set, AddData stores the absolute
        /// value of each numeric point.
        /// </summary>
        private bool _isPie = false;
        /// <summary>
        /// Series whose labels feed the X axis (primary) and the X prime axis (secondary). AddData
        /// keeps the first series it maps to each axis group, and AddStockData sets the primary one
        /// to its combined series.
        /// </summary>
        private Series _primarySeries = null;
        private Series _secondarySeries = null;

        #endregion

        public XLChartText ChartTitle
        {
            get
            {
                return _chartTitle;
            }
        }

        /// <summary>
        /// ToChart and InitalizeChart test this before IsStockChart, so a chart flagged as both is
        /// built as a bubble chart.
        /// </summary>
        public bool IsBubbleChart
        {
            get
            {
                return _isBubbleChart;
            }
            internal set
            {
                _isBubbleChart = value;
            }
        }

        public bool IsStockChart
        {
            get
            {
                return _isStockChart;
            }
            internal set
            {
                _isStockChart = value;
            }
        }

        public XLChartStockLineTypes StockChartType
        {
            get
            {
                return _stockChartType;
            }
            internal set
            {
                _stockChartType = value;
            }
        }

        public XLChartText DefaultText
        {
            get
            {
                return _defaultText;
            }
            internal set
            {
                _defaultText = value;
            }
        }

        public bool Is3D
        {
            get
            {
                return _is3D;
            }
            internal set
            {
                _is3D = value;
            }
        }

        /// <summary>
        /// Returns the live list, so callers add axis groups to it directly. The order matters,
        /// because index 0 is treated as the primary group and index 1 as the secondary group.
        /// </summary>
        public List<XLChartAxisParent> AxisParents
        {
            get
            {
                return _axisParents;
            }
        }

        public XLChartFrameFormat FrameFormat
        {
            get
            {
                return _frameFormat;
            }
        }

        /// <summary>
        /// Live list of series numbers used only to name series that have no title.
        /// </summary>
        public List<int> SeriesIndexes
        {
            get
            {
                return _seriesIndexes;
            }
        }

        public XLChartLegend Legend
        {
            get
            {
                return _legend;
            }
        }

        /// <summary>
        /// Live list of parsed series. Its order is the drawing order, and in stock charts it also
        /// decides which price component each series supplies.
        /// </summary>
        public List<XLChartSeries> SeriesData
        {
            get
            {
                return _series;
            }
        }

        public List<XLChartText> Annotations
        {
            get
            {
                return _annotations;
            }
        }

        public XLChart3D ThreeD
        {
            get
            {
                return _3D;
            }
        }

        public XLChartPosition ChartLocation
        {
            get
            {
                return _chartLocation;
            }
        }

        #region PUBLIC

        /// <summary>
        /// Nothing is prepared when the shape is created; all conversion work happens in ToChart.
        /// </summary>
        internal override void InitalizeShape()
        {
        }

        /// <summary>
        /// Builds a new chart control through ToChart and writes it to filename in the given image
        /// format. Each call rebuilds the whole chart from the parsed records.
        /// </summary>
        public void Export(string filename, ImageFormat format)
        {
            GSNetWinChart wChart = ToChart();
            wChart.Chart.Export(filename, format);
        }

        /// <summary>
        /// Returns a new control on every call. The steps run in a set order because each one reads
        /// state that the earlier steps left on the control or in the range fields.
        /// </summary>
        public GSNetWinChart ToChart()
        {
            GSNetWinChart wChart = new GSNetWinChart();
            // Must run first. It sets the control size and chart type, and it resets the flags and
            // ranges that the data steps then fill.
            InitalizeChart(wChart);
            AddAnnotations(wChart);
            // Bubble and stock data methods compute their own value ranges, so FindMaxAndMinValues
            // only runs for the other chart kinds.
            if (_isBubbleChart)
            {
                AddBubbleData(wChart);
            }
            else if (_isStockChart)
            {
                AddStockData(wChart);
            }
            else
            {
                if (_is3D)
                {
                    // Add3DData and AddData do the same per-series work; the 3D case is
                    // distinguished only by the chart type InitalizeChart has already set.
                    Add3DData(wChart);
                }
                else
                {
                    AddData(wChart);
                }
                // Runs after the drawings exist, because it reads SeriesDrawingList and replaces
                // the ranges gathered while the points were added.
                FindMaxAndMinValues(wChart);
            }
            // Needs the ranges and _primarySeries from the data step. In 3D it also calls SetUp3D,
            // which reads series drawing 0, so at least one drawing must have been added by this
            // point.
            ApplyAxisFormatting(wChart);
            AddLegend(wChart);
            if (_is3D)
            {
                // Runs after axis formatting, because it reads the LabelOffset marker and the
                // label format mask that step set, and it measures label text with the fonts
                // assigned there.
                Set3DPlotArea(wChart);
            }

            // Any frame line pattern other than None gives the chart a one-pixel, opaque black
            // border of the library's ThreeD border type.
            if (_frameFormat.LineFormat.Pattern != XLChartLineFormatPatterns.None)
            {
                wChart.Chart.Border.SimpleTransparency = 0;
                wChart.Chart.Border.SimpleWidth = 1;
                wChart.Chart.Border.SimpleColor = Color.Black;
                wChart.Chart.Border.BorderType = BorderType.ThreeD;
            }         
   
            // Makes the library reconcile the data and lay the chart out again after all settings
            // are in place, so the returned control is ready to draw or export.
            wChart.Chart.ReconcileDataAndRecalcForCodeGen();
            wChart.Chart.RecalcLayout();
            return wChart;
        }
        #endregion

        #region PRIVATE
        /// <summary>
        /// Places and pads the 3D plot area. A 3D pie gets a square, transparent grid centred on
        /// the axis group's rectangle. Other 3D charts use the rectangle as the grid and widen the
        /// margins to fit the measured axis labels and any axis title annotations.
        /// </summary>
        private void Set3DPlotArea(GSNetWinChart wChart)
        {
            if (wChart.Chart.ChartType == ChartType.Pie3D)
            {
                // Pads the pie by a tenth of the plot width on each side. A plot width of 200
                // gives a border of 20 and a 240 by 240 grid. Only the width is used, so the grid
                // stays square.
                int border = (int)(_axisParents[0].Position.Width * 0.1f);
                wChart.Chart.Grid.MarginAxisBottom = 0;
                wChart.Chart.Grid.MarginAxisLeft = 0;
                wChart.Chart.Grid.MarginAxisRight = 0;
                wChart.Chart.Grid.MarginAxisTop = 0;
                wChart.Chart.Grid.Background.Color = Color.Transparent;
                wChart.Chart.Grid.Size = new Size(_axisParents[0].Position.Width + (2 * border), _axisParents[0].Position.Width + (2 * border));
                // Centres the square grid on the plot rectangle. With X 50, width 200 and grid
                // width 240, the left edge is 50 + 100 - 120 = 30, and the vertical position is
                // computed the same way from Y and height.
                wChart.Chart.Grid.Location = new Point((_axisParents[0].Position.X + (_axisParents[0].Position.Width / 2) - (wChart.Chart.Grid.Size.Width / 2)), (_axisParents[0].Position.Y + (_axisParents[0].Position.Height / 2) - (wChart.Chart.Grid.Size.Height / 2)));

            }
            else
            {
                // Non-pie 3D plots use the axis group rectangle as the grid itself; the margins
                // set below make room for labels inside it.
                wChart.Chart.Grid.Location = new Point(_axisParents[0].Position.X, _axisParents[0].Position.Y);
                wChart.Chart.Grid.Size = new Size(_axisParents[0].Position.Width, _axisParents[0].Position.Height);


                // Graphics object used only to measure label strings in pixels for the margin
                // sizes.
                Graphics g = wChart.CreateGraphics();
                string mask0 = "";
                int width0 = 0; int height0 = 0;
                // LabelOffset equal to int.MaxValue is the marker that the 3D ApplyAxisFormatting
                // leaves when an axis line pattern is None. In that case no labels are measured
                // and a fixed 10-pixel margin is used.
                if (wChart.Chart.Grid.Axis3DY.LabelOffset == int.MaxValue)
                {
                    wChart.Chart.Grid.MarginAxisLeft = 10;
                }
                else
                {
                    // Formats the axis's active maximum with the label mask and measures it. Its
                    // width and height stand in for the size of the value labels.
                    double value = wChart.Chart.Grid.Axis3DY.GetActiveMaxValue();

                    mask0 = value.ToString(wChart.Chart.Grid.Axis3DY.LabelFormatMask);
                    SizeF size = g.MeasureString(mask0, wChart.Chart.Grid.Axis3DY.LabelProperties.Font);
                    width0 = (int)size.Width;
                    height0 = (int)size.Height;
                }

                int width1 = 0; int height1 = 0;
                int badWidth1 = 0, badHeight1 = 0;
                if (wChart.Chart.Grid.Axis3DX.LabelOffset == int.MaxValue)
                {
                    wChart.Chart.Grid.MarginAxisBottom = 10;
                }
                else
                {
                    // Measures every category label and keeps the largest width and height seen.
                    // When the rotate angle is not positive, width and height are swapped before
                    // the comparison.
                    for (int i = 0; i < wChart.Chart.Grid.Axis3DX.LabelSeries.DataPointCount(SeriesComponent.Y); i++)
                    {
                        mask0 = wChart.Chart.Grid.Axis3DX.LabelSeries.GetLabel(SeriesComponent.Y, i);
                       
                        SizeF size = g.MeasureString(mask0, wChart.Chart.Grid.Axis3DY.LabelProperties.Font);
                        if (wChart.Chart.Grid.Axis3DX.LabelProperties.RotateAngle > 0)
                        {
                            width1 = (int)size.Width;
                            height1 = (int)size.Height;
                        }
                        else
                        {
                            width1 = (int)size.Height;
                            height1 = (int)size.Width;
                        }
                        if (width1 > badWidth1)
                        {
                            badWidth1 = width1;
                        }
                        if (height1 > badHeight1)
                        {
                            badHeight1 = height1;
                        }
                    }
                }

                // Horizontal bar types show categories along the left and values along the bottom.
                // The left margin therefore takes the tallest category label, and the bottom
                // margin takes the value label height, each plus 10.
                if (wChart.Chart.ChartType == ChartType.Bar3D || wChart.Chart.ChartType == ChartType.StackedBar3D || wChart.Chart.ChartType == ChartType.PercentageStackedBar3D || wChart.Chart.ChartType == ChartType.ClusterBar3D || wChart.Chart.ChartType == ChartType.ClusterStackedBar3D)
                {
                    wChart.Chart.Grid.MarginAxisLeft = badHeight1 + 10;
                    wChart.Chart.Grid.MarginAxisBottom = height0 + 10;
                }
                else
                {
                    // Column-style 3D charts use the value label width for the left margin and the
                    // tallest category label for the bottom margin.
                    wChart.Chart.Grid.MarginAxisLeft = width0 + 10;
                    wChart.Chart.Grid.MarginAxisBottom = badHeight1 + 10;
                }
                wChart.Chart.Grid.MarginAxisTop = 0;

                // Adds room for axis titles: value-axis title width on the left, series-axis title
                // width on the right and category-axis title height at the bottom. The height
                // helper returns 20 when no such title exists.
                wChart.Chart.Grid.MarginAxisLeft += GetAnnotationWidth(XLChartObjectLinkTypes.ValueAxis);
                wChart.Chart.Grid.MarginAxisRight += GetAnnotationWidth(XLChartObjectLinkTypes.SeriesAxis);
                wChart.Chart.Grid.MarginAxisBottom += GetAnnotationHeight(XLChartObjectLinkTypes.CategoryAxis);
            }
        }

        /// <summary>
        /// Returns the width of the first annotation linked to the given axis type, or 0 when none
        /// is linked.
        /// </summary>
        int GetAnnotationWidth(XLChartObjectLinkTypes linkType)
        {
            for (int i = 0; i < _annotations.Count; i++)
            {
                if (_annotations[i].LinkType == linkType)
                {
                    return _annotations[i].Position.Width;
                }
            }
            return 0;
        }

        /// <summary>
        /// Returns the height of the first annotation linked to the given axis type. It falls back
        /// to 20 rather than 0 when none is linked, so the bottom margin keeps 20 pixels of room
        /// without a category title.
        /// </summary>
        int GetAnnotationHeight(XLChartObjectLinkTypes linkType)
        {
            for (int i = 0; i < _annotations.Count; i++)
            {
                if (_annotations[i].LinkType == linkType)
                {
                    return _annotations[i].Position.Height;
                }
            }
            return 20;
        }


        /// <summary>
        /// Prepares a new control: resets the range fields and flags, sizes the control, clears
        /// series and title, and in 2D derives the axis margins from the plot rectangle. It then
        /// picks the library chart type, with bubble first, then stock, then the first recognised
        /// chart-type record across the axis groups.
        /// </summary>
        private void InitalizeChart(GSNetWinChart wChart)
        {
            // Resets state that a previous ToChart call may have changed. SetChartType sets these
            // flags again below, and the data steps refill the ranges.
            _isPercentage = false;
            _isStacked = false;
            _primaryMaxValue = 0;
            _primaryMinValue = 0;
            _secondaryMaxValue = 0;
            _secondaryMinValue = 0;


            // The control takes the chart's stored size. ChartLocation width and height are later
            // used as denominators for the annotation and legend position shifts.
            wChart.Size = new System.Drawing.Size(_chartLocation.Width, _chartLocation.Height);

            // Clears any series and hides the legend. AddLegend shows it again only when the
            // parsed legend is visible, and the 8 by 8 box size feeds the legend column
            // calculation.
            wChart.Chart.RemoveAllSeries();
            wChart.Chart.Legend.IsVisible = false;
            wChart.Chart.Legend.BoxMode = LegendBoxMode.Custom;
            wChart.Chart.Legend.BoxSize = new Size(8, 8);
            wChart.Chart.Legend.AutoTextColor = false;

            // Blanks the library title and gives it zero size, because AddAnnotations draws the
            // title as an annotation instead.
            wChart.Chart.ChartTitle.Text = "";

            wChart.Chart.ChartTitle.Size = new Size(0, 0);
            if (!_is3D)
            {
                // Margins place the plot rectangle inside the chart. For a 600 by 400 chart with
                // the plot at (50,30) and size 500 by 320, the margins are bottom 50, top 30, left
                // 50 and right 50. The grid is then 600 by 400 at the origin, covering the whole
                // chart.
                wChart.Chart.Grid.MarginAxisBottom = _chartLocation.Height - _axisParents[0].Position.Height - _axisParents[0].Position.Y;
                wChart.Chart.Grid.MarginAxisTop = _axisParents[0].Position.Y;
                wChart.Chart.Grid.MarginAxisLeft = _axisParents[0].Position.X;
                wChart.Chart.Grid.MarginAxisRight = _chartLocation.Width - _axisParents[0].Position.Width - _axisParents[0].Position.X;
                wChart.Chart.Grid.Location = new Point(0, 0);
                wChart.Chart.Grid.Size = new Size(_axisParents[0].Position.Width + wChart.Chart.Grid.MarginAxisLeft + wChart.Chart.Grid.MarginAxisRight, _axisParents[0].Position.Height + wChart.Chart.Grid.MarginAxisBottom + wChart.Chart.Grid.MarginAxisTop);
                wChart.Chart.Grid.Background.BackgroundType = BackgroundType.Simple;
                // Passing -1 as series index tells GetColorFrom this is a background, so an
                // automatic or index-0 foreground resolves to white.
                wChart.Chart.Grid.Background.Color = GetColorFrom(_frameFormat.AreaFormat, -1);
            }

            if (this._isBubbleChart)
            {
                wChart.Chart.ChartType = ChartType.BubbleScatter;
            }
            else if (this._isStockChart)
            {
                // Drop bars select the HLC stock type; without them the chart uses the OHLC type.
                if (_axisParents[0].DropBars.Count > 0)
                {
                    wChart.Chart.ChartType = ChartType.StockHLC;
                }
                else
                {
                    wChart.Chart.ChartType = ChartType.StockOHLC;
                }
                switch (_stockChartType)
                {
                    case XLChartStockLineTypes.Drop:
                        break;
                    case XLChartStockLineTypes.HiLo:
                        break;
                    case XLChartStockLineTypes.Series:
                        break;
                }
            }
            else
            {
                // Nested loops stop at the first chart-type record that has a case here. Record
                // types without a case, such as Radar or Scatter in 3D, are passed over, and if
                // nothing matches, the chart type keeps the value the new control started with.
                if (_is3D)
                {
                    for (int i = 0; i < _axisParents.Count; i++)
                    {
                        for (int j = 0; j < _axisParents[i].ChartTypes.Count; j++)
                        {
                            switch (_axisParents[i].ChartTypes[j].Type)
                            {
                                case ChartTypes.XLChartTypes.Bar:
                                    SetChartType(wChart, (XLChartTypeBar)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Pie:
                                    SetChartType(wChart, (XLChartTypePie)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Area:
                                    SetChartType(wChart, (XLChartTypeArea)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Surface:
                                    SetChartType(wChart, (XLChartTypeSurface)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Line:
                                    SetChartType(wChart, (XLChartTypeLine)_axisParents[i].ChartTypes[j]);
                                    return;
                            }
                        }
                    }
                }
                else
                {

                    // The 2D search has no case for Line or Scatter, so those records are passed
                    // over and the search moves on to the next record.
                    for (int i = 0; i < _axisParents.Count; i++)
                    {
                        for (int j = 0; j < _axisParents[i].ChartTypes.Count; j++)
                        {
                            switch (_axisParents[i].ChartTypes[j].Type)
                            {
                                case ChartTypes.XLChartTypes.Bar:
                                    if ((((XLChartTypeBar)_axisParents[i].ChartTypes[j]).IsStacked) || (((XLChartTypeBar)_axisParents[i].ChartTypes[j]).IsShowPercentage))
                                    {
                                        SetChartType(wChart, (XLChartTypeBar)_axisParents[i].ChartTypes[j]);
                                        return;
                                    }
                                    else
                                    {
                                        SetChartType(wChart, (XLChartTypeBar)_axisParents[i].ChartTypes[j]);
                                        return;
                                    }
                                case ChartTypes.XLChartTypes.Pie:
                                    SetChartType(wChart, (XLChartTypePie)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Area:
                                    SetChartType(wChart, (XLChartTypeArea)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Radar:
                                    SetChartType(wChart, (XLChartTypeRadar)_axisParents[i].ChartTypes[j]);
                                    return;
                                case ChartTypes.XLChartTypes.Surface:
                                    SetChartType(wChart, (XLChartTypeSurface)_axisParents[i].ChartTypes[j]);
                                    return;
                            }
                        }
                    }
                }
            }

        }


        /// <summary>
        /// Only 3D surface charts change the chart type; in 2D the type set earlier stays as it is.
        /// </summary>
        private void SetChartType(GSNetWinChart wChart, XLChartTypeSurface chartType)
        {
            if (_is3D)
            {
                wChart.Chart.ChartType = ChartType.Surface3D;
            }
        }

        /// <summary>
        /// Radar records always become a PolarSurface chart, whether or not the chart is 3D.
        /// </summary>
        private void SetChartType(GSNetWinChart wChart, XLChartTypeRadar chartType)
        {
            wChart.Chart.ChartType = ChartType.PolarSurface;
        }


        /// <summary>
        /// Only 3D line charts change the chart type; 2D line series get their look from the marker
        /// type set in AddData.
        /// </summary>
        private void SetChartType(GSNetWinChart wChart, XLChartTypeLine chartType)
        {
            if (_is3D)
            {
                wChart.Chart.ChartType = ChartType.Line3D;
            }
        }

        /// <summary>
        /// Percentage takes precedence over stacked. Unlike the bar overload, the percentage case
        /// sets only _isPercentage; FindMaxAndMinValues checks that flag first, so the range still
        /// becomes 0 to 100.
        /// </summary>
        private void SetChartType(GSNetWinChart wChart, XLChartTypeArea chartType)
        {
            if (_is3D)
            {
                if (chartType.IsInPercentage)
                {
                    _isPercentage = true;
                    wChart.Chart.ChartType = ChartType.PercentageArea3D;
                }
                else if (chartType.IsStacked)
                {
                    _isStacked = true;
                    wChart.Chart.ChartType = ChartType.StackedArea3D;
                }
                else
                {
                    wChart.Chart.ChartType = ChartType.Area3D;
                }
            }
            else
            {
                if (chartType.IsInPercentage)
                {
                    _isPercentage = true;
                    wChart.Chart.ChartType = ChartType.PercentageArea;
                }
                else if (chartType.IsStacked)
                {
                    _isStacked = true;
                    wChart.Chart.ChartType = ChartType.StackedArea;
                }
                else
                {
                    wChart.Chart.ChartType = ChartType.Area;
                }
            }
        }

        /// <summary>
        /// Selects Pie or Pie3D, marks the chart as a pie for AddData, and turns the spreadsheet
        /// start angle into one of four compass start positions with clockwise direction.
        /// </summary>
        private void SetChartType(GSNetWinChart wChart, XLChartTypePie chartType)
        {
            _isPie = true;
            if (_is3D)
            {
                wChart.Chart.ChartType = ChartType.Pie3D;
            }
            else
            {
                wChart.Chart.ChartType = ChartType.Pie;
            }
            wChart.Chart.Grid.AxisPie.Direction = RotationDirection.Clockwise;
            // Quadrants are centred on the compass points. 0 to 45 and 315 upward map to North, up
            // to 135 to East, up to 225 to South, and the rest to West, so an AngleStart of 90
            // starts the pie at East.
            if (chartType.AngleStart >= 315 || chartType.AngleStart <= 45)
            {
                wChart.Chart.Grid.AxisPie.StartPosition = PolarAxisPositionType.North;
            }
            else if (chartType.AngleStart <= 135)
            {
                wChart.Chart.Grid.AxisPie.StartPosition = PolarAxisPositionType.East;
            }
            else if (chartType.AngleStart <= 225)
            {
                wChart.Chart.Grid.AxisPie.StartPosition = PolarAxisPositionType.South;
            }
            else
            {
                wChart.Chart.Grid.AxisPie.StartPosition = PolarAxisPositionType.West;
            }
        }

        /// <summary>
        /// IsHorizontal chooses bar types over column types. In each group percentage wins over
        /// stacked, and stacked wins over clustered, with clustered available only in 3D.
        /// Percentage types also set _isStacked, since they are stacked types.
        /// </summary>
        private void SetChartType(GSNetWinChart wChart, XLChartTypeBar chartType)
        {
            if (_is3D)
            {
                if (chartType.IsHorizontal)
                {
                    if (chartType.IsShowPercentage)
                    {
                        wChart.Chart.ChartType = ChartType.PercentageStackedBar3D;
                        _isStacked = true;
                        _isPercentage = true;
                    }
                    else if (chartType.IsStacked)
                    {
                        wChart.Chart.ChartType = ChartType.StackedBar3D;
                        _isStacked = true;
                    }
                    else if (_3D.IsCluster)
                    {
                        wChart.Chart.ChartType = ChartType.ClusterBar3D;
                    }
                    else
                    {
                        wChart.Chart.ChartType = ChartType.Bar3D;

                    }
                }
                else
                {
                    if (chartType.IsShowPercentage)
                    {
                        wChart.Chart.ChartType = ChartType.PercentageColumn3D;
                        _isStacked = true;
                        _isPercentage = true;
                    }
                    else if (chartType.IsStacked)
                    {
                        wChart.Chart.ChartType = ChartType.StackedColumn3D;
                        _isStacked = true;
                    }
                    else if (_3D.IsCluster)
                    {
                        wChart.Chart.ChartType = ChartType.ClusterColumn3D;
                    }
                    else
                    {
                        wChart.Chart.ChartType = ChartType.Column3D;
                    }
                }
                // The stored gap is divided by 6 to get the library bar gap, so a gap of 150
                // becomes 25.
                wChart.Chart.Grid.Axis3DX.BarGap = chartType.Gap / 6;
            }
            else
            {
                if (chartType.IsHorizontal)
                {
                    if (chartType.IsShowPercentage)
                    {
                        wChart.Chart.ChartType = ChartType.PercentageStackedBar;
                        _isStacked = true;
                        _isPercentage = true;
                    }
                    else if (chartType.IsStacked)
                    {
                        wChart.Chart.ChartType = ChartType.StackedBar;
                        _isStacked = true;
                    }
                    else
                    {
                        wChart.Chart.ChartType = ChartType.Bar;
                    }
                }
                else
                {
                    if (chartType.IsShowPercentage)
                    {
                        wChart.Chart.ChartType = ChartType.PercentageColumn;
                        _isStacked = true;
                        _isPercentage = true;
                    }
                    else if (chartType.IsStacked)
                    {
                        wChart.Chart.ChartType = ChartType.StackedColumn;
                        _isStacked = true;
                    }
                    else
                    {
                        wChart.Chart.ChartType = ChartType.Column;
                    }
                }
                // 2D bars also copy the overlap as it is, onto the primary X axis.
                wChart.Chart.Grid.AxisX.BarGap = chartType.Gap / 6;
                wChart.Chart.Grid.AxisX.BarOverlap = chartType.Overlap;
            }

        }
        /// <summary>
        /// Builds the symbol for one point. It uses the point's marker format, else the series
        /// default marker format. With neither, it falls back to one of eight built-in symbols
        /// chosen by series index, filled with fillColour.
        /// </summary>
        private Symbol CreateMarkerPointSymbol(XLChartSeriesDataFormat format, int seriesIndex, XLChartSeriesDataFormat defaultFormat, Color fillColour)
        {
            Symbol symbol = new Symbol();

            XLChartMarkerFormat markerFormat = null;
            if (format.MarkerFormat != null)
            {
                markerFormat = format.MarkerFormat;
            }
            else if (defaultFormat.MarkerFormat != null)
            {
                markerFormat = defaultFormat.MarkerFormat;
            }

            if (markerFormat == null)
            {
                symbol.Background.BackgroundType = BackgroundType.Simple;
                symbol.Size = 6;
                symbol.Background.Color = fillColour;
                symbol.OutlineEnabled = false;
                // Cycles through the eight built-in symbols by series index. Series 9 gives 9 % 8
                // = 1 and so a square, the same as series 1.
                switch (seriesIndex % 8)
                {
                    case 0:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.Diamond;
                        break;
                    case 1:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.Square;
                        break;
                    case 2:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.TriangleUpPointing;
                        break;
                    case 3:
                        symbol.Type = SymbolType.Pattern;
                        symbol.Pattern = SymbolPattern.FDiagonalDottedLine;
                        break;
                    case 4:
                        symbol.Type = SymbolType.Pattern;
                        symbol.Pattern = SymbolPattern.PlusSignDottedLine;
                        break;
                    case 5:
                        symbol.Type = SymbolType.Pattern;
                        symbol.Pattern = SymbolPattern.Until;
                        break;
                    case 6:
                        symbol.Type = SymbolType.Pattern;
                        symbol.Pattern = SymbolPattern.BDiagonalDottedLine;
                        break;
                    case 7:
                        symbol.Type = SymbolType.Pattern;
                        symbol.Pattern = SymbolPattern.X;
                        break;
                }
            }
            else
            {
                symbol.Background.BackgroundType = BackgroundType.Simple;
                symbol.Background.Color = markerFormat.Background;
                // Symbol size comes from the marker line size divided by 10, minus 1. A line size
                // of 70 gives a symbol size of 6.
                symbol.Size = (markerFormat.LineSize / 10) - 1;
                symbol.OutlineEnabled = false;

                switch (markerFormat.MarkerType)
                {
                    case XLChartMarkerFormatTypes.Circle:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.Circle;
                        break;
                    case XLChartMarkerFormatTypes.Diamond:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.Diamond;
                        break;
                    // NoMarker keeps the symbol but gives it size 0, so nothing shows; its type is
                    // left unset.
                    case XLChartMarkerFormatTypes.NoMarker:
                        symbol.Size = 0;
                        break;
                    case XLChartMarkerFormatTypes.Triangle:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.TriangleUpPointing;
                        break;
                    case XLChartMarkerFormatTypes.PlusSign:
                        symbol.Pattern = SymbolPattern.PlusSignDottedLine;
                        symbol.Type = SymbolType.Pattern;
                        symbol.PatternColor = markerFormat.Background;
                        break;
                    case XLChartMarkerFormatTypes.Square:
                        symbol.Type = SymbolType.Shape;
                        symbol.Shape = SymbolShape.Square;
                        break;
                    case XLChartMarkerFormatTypes.X:
                        symbol.Pattern = SymbolPattern.X;
                        symbol.Type = SymbolType.Pattern;
                        symbol.PatternColor = markerFormat.Background;
                        break;
                }
            }
            return symbol;
        }

        /// <summary>
        /// Fill for a point or series. It uses the point's area format, then the series default
        /// area format, and with neither takes workbook palette entry seriesIndex + 16. Series 2
        /// therefore gets entry 18 when no area format exists.
        /// </summary>
        private Background CreateBackground(XLChartSeriesDataFormat format, int seriesIndex, XLChartSeriesDataFormat defaultFormat)
        {
            Background background = new Background();
            background.BackgroundType = BackgroundType.Simple;
            if (format.AreaFormat == null)
            {
                if (defaultFormat.AreaFormat == null)
                {
                    background.Color = this.Worksheet.Workbook.Settings.ColourPalette[seriesIndex + 16];
                }
                else
                {
                    background.Color = GetColorFrom(defaultFormat.AreaFormat, seriesIndex);
                }
            }
            else
            {
                background.Color = GetColorFrom(format.AreaFormat, seriesIndex);
            }

            return background;
        }

        /// <summary>
        /// Same fallback order as CreateBackground but using marker formats. The palette fallback
        /// starts at offset 24, so series 2 gets entry 26.
        /// </summary>
        private Background CreateBackgroundFromMarker(XLChartSeriesDataFormat format, int seriesIndex, XLChartSeriesDataFormat defaultFormat)
        {
            Background background = new Background();
            background.BackgroundType = BackgroundType.Simple;
            if (format.MarkerFormat == null)
            {
                if (defaultFormat.MarkerFormat == null)
                {
                    background.Color = this.Worksheet.Workbook.Settings.ColourPalette[seriesIndex + 24];
                }
                else
                {
                    background.Color = GetColorFrom(defaultFormat.MarkerFormat, seriesIndex);
                }
            }
            else
            {
                background.Color = GetColorFrom(format.MarkerFormat, seriesIndex);
            }
            return background;
        }

        /// <summary>
        /// Resolves an area format to a colour. Series index -1 marks a background, which becomes
        /// white when the foreground index is 0 or 1. For series, index 1 gives the palette colour
        /// at seriesIndex + 16 when auto-formatted and transparent otherwise. Any other index uses
        /// the stored foreground.
        /// </summary>
        private Color GetColorFrom(XLChartAreaFormat area, int seriesIndex)
        {
            if (area.ForegroundIndex == 0 && seriesIndex == -1)
            {
                return Color.White;
            }
            if (area.ForegroundIndex == 1)
            {
                if (seriesIndex == -1)
                {
                    return Color.White;
                }
                else if (area.IsAutoFormat)
                {
                    return this.Worksheet.Workbook.Settings.ColourPalette[seriesIndex + 16];
                }
                else
                {
                    return Color.Transparent;
                }
            }
            else
            {
                return area.Foreground;
            }
        }
        /// <summary>
        /// Marker foreground index 1 means the palette colour at seriesIndex + 24 unless the
        /// foreground is set to none, which gives transparent. Other indexes use the stored
        /// foreground colour.
        /// </summary>
        private Color GetColorFrom(XLChartMarkerFormat marker, int seriesIndex)
        {
            if (marker.ForegroundIndex == 1)
            {
                if (!marker.IsForegroundNone)
                {
                    return this.Worksheet.Workbook.Settings.ColourPalette[seriesIndex + 24];
                }
                else
                {
                    return Color.Transparent;
                }

            }
            else
            {
                return marker.Foreground;
            }
        }

        /// <summary>
        /// Line colour comes from the point's line format, then the series default line format, and
        /// without either from palette entry seriesIndex + 24, which is the same entry used for
        /// marker fills.
        /// </summary>
        private void ApplyLineSettings(SeriesDrawing drawing, XLChartSeriesDataFormat format, int seriesIndex, XLChartSeriesDataFormat defaultFormat)
        {
            XLChartLineFormat lineFormat = null;
            if (format.LineFormat != null)
            {
                lineFormat = format.LineFormat;
            }
            else if (defaultFormat.LineFormat != null)
            {
                lineFormat = defaultFormat.LineFormat;
            }

            if (lineFormat == null)
            {
                drawing.MarkerLine.Color = this.Worksheet.Workbook.Settings.ColourPalette[seriesIndex + 24];
            }
            else
            {
                drawing.MarkerLine.Color = lineFormat.Color;
            }
        }

        /// <summary>
        /// Sets a parallel projection with clockwise degrees. The cage is tilted by the stored
        /// elevation and turned by the stored rotation minus 20, so a rotation of 20 faces the cage
        /// straight on. A 3D pie is tilted by 90 minus elevation, so an elevation of 30 gives 60.
        /// </summary>
        private void SetUp3D(GSNetWinChart wChart)
        {
            wChart.Chart.Grid.Cage.Rotation.ProjectionType = Projection.Parallel;
            wChart.Chart.Grid.AxisAngular.RotationDirection = RotationDirection.Clockwise;
            wChart.Chart.Grid.AxisAngular.AngularUnits = AngularUnits.Degrees;
            wChart.Chart.Grid.Cage.Rotation.XAxisRotation = _3D.Elevation;
            wChart.Chart.Grid.Cage.Rotation.YAxisRotation = _3D.Rotation - 20;
            wChart.Chart.Grid.Cage.Rotation.ZAxisRotation = 0;
            // Reads series drawing 0, so it needs a drawing to exist. ToChart therefore calls this
            // only after the data step.
            wChart.Chart.GetSeriesDrawing(0).Pie3DRotation = 90 - _3D.Elevation;
        }

        /// <summary>
        /// Connects the label series to the X axes and then formats each parsed axis. Category and
        /// value axes of group 0 go to the primary axes, those of later groups go to the prime
        /// axes, and 3D charts use the 3D axes. Series axes always go to the 3D Z axis.
        /// </summary>
        private void ApplyAxisFormatting(GSNetWinChart wChart)
        {
            if (_is3D)
            {
                wChart.Chart.Grid.Axis3DX.LabelSeries = _primarySeries;
                SetUp3D(wChart);
            }
            else
            {
                wChart.Chart.Grid.AxisX.LabelSeries = _primarySeries;
                wChart.Chart.Grid.AxisXPrime.LabelSeries = _secondarySeries;
                wChart.Chart.Grid.AxisBackgroundEnabled = true;
                // The 2D axis background takes its colour from the first axis group's frame area
                // foreground, without palette resolution.
                wChart.Chart.Grid.AxisBackground.Color = _axisParents[0].FrameFormat.AreaFormat.Foreground;
            }

            for (int i = 0; i < _axisParents.Count; i++)
            {
                for (int j = 0; j < _axisParents[i].AxisFormats.Count; j++)
                {
                    switch (_axisParents[i].AxisFormats[j].Type)
                    {
                        case XLChartAxisTypes.CategoryOrX:
                            if (_is3D)
                            {
                                ApplyAxisFormatting(wChart, wChart.Chart.Grid.Axis3DX, _axisParents[i].AxisFormats[j], true, false, false);
                            }
                            else
                            {
                                if (i == 0)
                                {
                                    // The i == 0 argument is true in this branch and false in the
                                    // prime-axis branch. The 2D overload uses it to choose between
                                    // primary and secondary ranges.
                                    ApplyAxisFormatting(wChart.Chart.Grid.AxisX, _axisParents[i].AxisFormats[j], i == 0);
                                }
                                else
                                {
                                    ApplyAxisFormatting(wChart.Chart.Grid.AxisXPrime, _axisParents[i].AxisFormats[j], i == 0);
                                }
                            }
                            break;
                        case XLChartAxisTypes.Value:
                            if (_is3D)
                            {
                                ApplyAxisFormatting(wChart, wChart.Chart.Grid.Axis3DY, _axisParents[i].AxisFormats[j], false, true, false);
                            }
                            else
                            {
                                if (i == 0)
                                {
                                    ApplyAxisFormatting(wChart.Chart.Grid.AxisY, _axisParents[i].AxisFormats[j], i == 0);
                                }
                                else
                                {
                                    ApplyAxisFormatting(wChart.Chart.Grid.AxisYPrime, _axisParents[i].AxisFormats[j], i == 0);
                                }
                            }
                            break;
                        case XLChartAxisTypes.Series:
                            ApplyAxisFormatting(wChart, wChart.Chart.Grid.Axis3DZ, _axisParents[i].AxisFormats[j], false, false, true);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the first series' category values into the axis label series: literal values as
        /// they are, referenced values from the worksheet cell. It needs axis.LabelSeries set and
        /// at least one series.
        /// </summary>
        private void ApplyAxisLabels(Axis2DLinear axis)
        {
            for (int i = 0; i < _series[0].Categories.Count; i++)
            {
                if (_series[0].Categories[i].Value == null)
                {
                    XLCell cell = Worksheet.Workbook.WorkSheets[_series[0].Categories[i].Sheet].GetCell(_series[0].Categories[i].Row, _series[0].Categories[i].Column);
                    axis.LabelSeries.SetValue(SeriesComponent.Y, i, cell.Value);
                }
                else
                {
                    axis.LabelSeries.SetValue(SeriesComponent.Y, i, _series[0].Categories[i].Value);
                }
            }
        }

        /// <summary>
        /// Formats one 3D axis: label font, grid lines, value scale, wall colours, label mask and
        /// hidden-line handling. The flags say which axis is passed, and only isYAxis is read here.
        /// </summary>
        private void ApplyAxisFormatting(GSNetWinChart wChart, Axis3DLinear axis, XLChartAxisFormat format, bool isXAxis, bool isYAxis, bool isZAxis)
        {
            ApplyAxisFontFormatting(axis, format.FontIndex, format.TickFormat);

            // Without a gridline format the grid lines are turned off. With one, they are on
            // unless its pattern is None, and they take its colour and dash style.
            if (format.MajorGridlineFormat == null)
            {
                axis.GridLinesOn = false;
            }
            else
            {
                axis.GridLinesOn = format.MajorGridlineFormat.Pattern != XLChartLineFormatPatterns.None;
                axis.GridLineProperties.Color = format.MajorGridlineFormat.Color;
                axis.GridLineProperties.DashStyle = FixStyle(format.MajorGridlineFormat.Pattern);
            }
            if (format.MinorGridlineFormat == null)
            {
                axis.MinorGridLinesOn = false;
            }
            else
            {
                axis.MinorGridLinesOn = format.MinorGridlineFormat.Pattern != XLChartLineFormatPatterns.None;
                axis.MinorGridLineProperties.Color = format.MinorGridlineFormat.Color;
                axis.MinorGridLineProperties.DashStyle = FixStyle(format.MinorGridlineFormat.Pattern);
            }

            // Value axes get a linear scale. Limits and intervals come from the parsed format, or
            // are derived from the primary range when the automatic flags are set.
            if (format.Type == XLChartAxisTypes.Value)
            {
                axis.AxisScale = AxisScaleType.Linear;
                double minValue = 0;
                double maxValue = 0;
                double majorInc = 0;
                double minorInc = 0;

                // With IsAutoMinor set, the major interval is generated from the primary range, so
                // a range of 100 gives an interval of 20. Otherwise the stored MajorInc is used.
                if (format.ValueFormat.IsAutoMinor)
                {
                    majorInc = XLChart.GenerateAutoInterval(_primaryMaxValue - _primaryMinValue);
                }
                else
                {
                    majorInc = (float)format.ValueFormat.MajorInc;
                }
                // When IsAutoMinor is set, the minor tick count is 4; otherwise the stored
                // MinorInc is cast to an int tick count below.
                if (format.ValueFormat.IsAutoMinor)
                {
                    minorInc = 4;
                }
                else
                {
                    minorInc = (float)format.ValueFormat.MinorInc;
                }
                // Automatic minimum is 0 unless the data has negatives, and percentage charts also
                // stay at 0. Otherwise the negative minimum is rounded outward the same way as the
                // maximum: a minimum of -23 with interval 5 becomes -30.
                if (format.ValueFormat.IsAutoMin)
                {
                    if (_primaryMinValue >= 0)
                    {
                        minValue = 0;
                    }
                    else if (_isPercentage)
                    {
                        minValue = 0;
                    }
                    else
                    {
                        minValue = -1 * XLChart.GenerateAutoMax(-1 * _primaryMinValue, majorInc);
                    }
                }
                else
                {
                    minValue = format.ValueFormat.Min;
                }
                // Automatic maximum is 100 for percentage charts. Otherwise it is rounded up by
                // GenerateAutoMax, so 23 with interval 5 becomes 30 and 21 becomes 25.
                if (format.ValueFormat.IsAutoMax)
                {
                    if (_isPercentage)
                    {
                        maxValue = 100;
                    }
                    else
                    {
                        maxValue = XLChart.GenerateAutoMax(_primaryMaxValue, majorInc);
                    }
                }
                else
                {
                    maxValue = format.ValueFormat.Max;
                }

                axis.MaxAxisValueUser = maxValue;
                axis.MinAxisValueUser = minValue;
                axis.MajorTickCount = 0;
                axis.MajorTickInterval = majorInc;
                axis.MinorTicks = (int)minorInc;
            }
            // An area format on the category axis colours the back and left walls; one on the
            // value axis colours the floor. A floor pattern equal to 0xFF takes palette entry 15
            // instead of the stored foreground.
            if (format.AreaFormat != null)
            {
                if (format.Type == XLChartAxisTypes.CategoryOrX)
                {
                    wChart.Chart.Grid.Cage.WallBack.IsVisible = true;
                    wChart.Chart.Grid.Cage.WallBack.InteriorBackground.Color = format.AreaFormat.Foreground;
                    wChart.Chart.Grid.Cage.WallLeft.IsVisible = true;
                    wChart.Chart.Grid.Cage.WallLeft.InteriorBackground.Color = format.AreaFormat.Foreground;

                }
                else if (format.Type == XLChartAxisTypes.Value)
                {
                    wChart.Chart.Grid.Cage.WallBottom.IsVisible = true;
                    if (format.AreaFormat.Pattern == 0xFF)
                    {
                        wChart.Chart.Grid.Cage.WallBottom.InteriorBackground.Color = Worksheet.Workbook.Settings.ColourPalette[15];
                    }
                    else
                    {
                        wChart.Chart.Grid.Cage.WallBottom.InteriorBackground.Color = format.AreaFormat.Foreground;
                    }
                }
            }
            // Percentage value labels show a literal percent sign after the number. Other value
            // labels copy the number format of the first value that points at a cell, keeping only
            // the section before the first ';', which in Excel formats is the positive-number
            // section.
            if (isYAxis)
            {
                if (_isPercentage)
                {
                    axis.LabelFormatMask = "#0.'%'";
                }
                else
                {
                    try
                    {
                        int rowIndex = 0;
                        // Skips values stored as literals to reach the first cell reference. If
                        // every value is a literal, the index runs past the list, the exception is
                        // caught, and the mask keeps its previous setting.
                        while (_series[0].Values[rowIndex].Value != null)
                        {
                            rowIndex++;
                        }
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[0].Values[rowIndex].Sheet].GetCell(_series[0].Values[rowIndex].Row, _series[0].Values[rowIndex].Column);
                        if (cell != null)
                        {
                            axis.LabelFormatMask = ExcelValueFormatter.ToSafeFormat(cell.FormatString.Split(';')[0]);
                        }
                    }
                    catch (Exception e)
                    { }
                }
            }
            // A None axis line disables ticks and sets LabelOffset to int.MaxValue. Set3DPlotArea
            // treats that value as meaning the labels are hidden.
            if (format.AxisLineFormat != null)
            {
                if (format.AxisLineFormat.Pattern == XLChartLineFormatPatterns.None)
                {
                    axis.TickMode = TickMode.Disabled;
                    axis.LabelOffset = int.MaxValue;
                }
            }
        }

        /// <summary>
        /// Sets axis label font, colour and auto-rotation. Without a tick format it returns early,
        /// leaving the library defaults. Font indexes are 1-based into Workbook.Fonts, and -1 means
        /// the default text font and colour are used.
        /// </summary>
        private void ApplyAxisFontFormatting(AxisBase axis, int fontIndex, XLChartTickFormat tickFormat)
        {
            //No need to go any futher

            if (tickFormat == null) return;

            axis.LabelProperties.TextRenderingMode = System.Drawing.Text.TextRenderingHint.SystemDefault;

            axis.LabelProperties.TextTrimmingMode = System.Drawing.StringTrimming.Character;
            axis.LabelProperties.AutoAdjustAlignment = tickFormat.IsAutoRotation;
            if (fontIndex == -1)
            {
                axis.LabelProperties.Font = this.Worksheet.Workbook.Fonts[_defaultText.FontIndex - 1].ToFont();
                axis.LabelProperties.Color = _defaultText.Color;
            }
            else
            {
                axis.LabelProperties.Font = this.Worksheet.Workbook.Fonts[fontIndex - 1].ToFont();
                if (tickFormat != null)
                {
                    axis.LabelProperties.Color = tickFormat.Color;
                }
            }
        }

        /// <summary>
        /// Formats one 2D axis: line visibility, font, grid lines, label rotation, value scale from
        /// the primary or secondary range, tick style, minor tick count, label mask and colour. A
        /// hidden axis line also disables ticks and moves the labels off the chart.
        /// </summary>
        private void ApplyAxisFormatting(Axis2DLinear axis, XLChartAxisFormat format, bool isPrimaryAxis)
        {
            // No line format means a visible axis line; otherwise the line is hidden only when its
            // pattern is None.
            if (format.AxisLineFormat == null)
            {
                axis.AxisLineVisible = true;
            }
            else
            {
                axis.AxisLineVisible = format.AxisLineFormat.Pattern != XLChartLineFormatPatterns.None;
            }

            axis.AxisScale = AxisScaleType.Linear;

            ApplyAxisFontFormatting(axis, format.FontIndex, format.TickFormat);
            // A minor gridline format turns on both minor and major grid lines with its own style.
            // A major gridline format, when present, then overrides the major line settings.
            if (format.MinorGridlineFormat == null)
            {
                axis.MinorGridLinesOn = false;
                axis.GridLinesOn = false;
            }
            else
            {

                axis.MinorGridLinesOn = format.MinorGridlineFormat.Pattern != XLChartLineFormatPatterns.None;
                axis.MinorGridLineProperties.Color = format.MinorGridlineFormat.Color;
                axis.MinorGridLineProperties.DashStyle = FixStyle(format.MinorGridlineFormat.Pattern);
                axis.GridLinesOn = format.MinorGridlineFormat.Pattern != XLChartLineFormatPatterns.None;
                axis.GridLineProperties.Color = format.MinorGridlineFormat.Color;
                axis.GridLineProperties.DashStyle = FixStyle(format.MinorGridlineFormat.Pattern);
            }
            if (format.MajorGridlineFormat != null)
            {
                axis.GridLinesOn = format.MajorGridlineFormat.Pattern != XLChartLineFormatPatterns.None;
                axis.GridLineProperties.Color = format.MajorGridlineFormat.Color;
                axis.GridLineProperties.DashStyle = FixStyle(format.MajorGridlineFormat.Pattern);
            }

            // Category labels are rotated by FixRotation. Without a tick format a rotation of 45
            // is used, which FixRotation turns into 315.
            if (format.Type == XLChartAxisTypes.CategoryOrX)
            {
                if (format.TickFormat != null)
                {
                    axis.LabelProperties.RotateAngle = FixRotation(format.TickFormat.TextRotation);
                }
                else
                {
                    axis.LabelProperties.RotateAngle = FixRotation(45);
                }
            }
            // Defaults used if the branches below set nothing else: ticks drawn on the AxisLeft
            // side and no minor ticks.
            double numMinorTick = 0;
            TickDrawStyle tickDrawStyle = TickDrawStyle.AxisLeft;
            if (format.Type == XLChartAxisTypes.Value)
            {

                double minValue = 0;
                double maxValue = 0;
                double majorInc = 0;

                // The primary axis uses the primary range and honours percentage charts. The
                // secondary axis uses the secondary range and has no percentage case, so its
                // automatic limits always come from rounding.
                if (isPrimaryAxis)
                {
                    if (format.ValueFormat.IsAutoMinor)
                    {
                        majorInc = XLChart.GenerateAutoInterval(_primaryMaxValue - _primaryMinValue);
                    }
                    else
                    {
                        majorInc = (float)format.ValueFormat.MajorInc;
                    }
                    if (format.ValueFormat.IsAutoMinor)
                    {
                        numMinorTick = 4;
                    }
                    else
                    {
                        numMinorTick = (float)format.ValueFormat.MinorInc;
                    }
                    if (format.ValueFormat.IsAutoMin)
                    {
                        // With a primary minimum of -7 and interval 2, GenerateAutoMax(7, 2) gives
                        // 6 + 2 + 2 = 10, so the axis starts at -10. A non-negative minimum starts
                        // the axis at 0.
                        if (_primaryMinValue >= 0)
                        {
                            minValue = 0;
                        }
                        else if (_isPercentage)
                        {
                            minValue = 0;
                        }
                        else
                        {
                            minValue = -1 * XLChart.GenerateAutoMax(-1 * _primaryMinValue, majorInc);
                        }
                    }
                    else
                    {
                        minValue = format.ValueFormat.Min;
                    }
                    if (format.ValueFormat.IsAutoMax)
                    {
                        if (_isPercentage)
                        {
                            maxValue = 100;
                        }
                        else
                        {
                            maxValue = XLChart.GenerateAutoMax(_primaryMaxValue, majorInc);
                        }

                    }
                    else
                    {
                        maxValue = format.ValueFormat.Max;
                    }
                }
                else
                {

                    if (format.ValueFormat.IsAutoMinor)
                    {
                        majorInc = XLChart.GenerateAutoInterval(_secondaryMaxValue - _secondaryMinValue);
                    }
                    else
                    {
                        majorInc = (float)format.ValueFormat.MajorInc;
                    }
                    if (format.ValueFormat.IsAutoMinor)
                    {
                        numMinorTick = 4;
                    }
                    else
                    {
                        numMinorTick = (float)format.ValueFormat.MinorInc;
                    }
                    if (format.ValueFormat.IsAutoMin)
                    {
                        if (_secondaryMinValue >= 0)
                        {
                            minValue = 0;
                        }
                        else
                        {
                            minValue = -1 * XLChart.GenerateAutoMax(-1 * _secondaryMinValue, majorInc);
                        }
                    }
                    else
                    {
                        minValue = format.ValueFormat.Min;
                    }
                    if (format.ValueFormat.IsAutoMax)
                    {
                        maxValue = XLChart.GenerateAutoMax(_secondaryMaxValue, majorInc);
                    }
                    else
                    {
                        maxValue = format.ValueFormat.Max;
                    }
                }

                // With no tick format on a value axis, major and minor ticks are both suppressed.
                if (format.TickFormat == null)
                {
                    tickDrawStyle = TickDrawStyle.None;
                    numMinorTick = 0;
                }
                else
                {
                    // Maps spreadsheet tick placement to the library's draw style: Cross draws
                    // none, Inside uses AxisLeft, Outside uses AxisRight, and Invisible draws none
                    // and also sets the tick size to 0.
                    switch (format.TickFormat.MajorTickType)
                    {
                        case XLChartTickTypes.Cross:
                            tickDrawStyle = TickDrawStyle.None;
                            break;
                        case XLChartTickTypes.Inside:
                            tickDrawStyle = TickDrawStyle.AxisLeft;
                            break;
                        case XLChartTickTypes.Invisible:
                            tickDrawStyle = TickDrawStyle.None;
                            axis.TickSize = 0;
                            break;
                        case XLChartTickTypes.Outside:
                            tickDrawStyle = TickDrawStyle.AxisRight;
                            break;
                    }
                    // On a value axis, any visible minor tick type gives 4 minor ticks per major
                    // interval.
                    switch (format.TickFormat.MinorTickType)
                    {
                        case XLChartTickTypes.Invisible:
                            numMinorTick = 0;
                            break;
                        default:
                            numMinorTick = 4;
                            break;
                    }
                }
                axis.MaxAxisValueUser = maxValue;
                axis.MinAxisValueUser = minValue;
                axis.MajorTickCount = 0;
                axis.MajorTickInterval = majorInc;
                // Minor grid lines force 4 minor ticks, even when the tick format hid them, so
                // each minor grid line has a tick to follow.
                if (format.MinorGridlineFormat != null)
                {
                    numMinorTick = 4;
                }
                // Same label mask rule as the 3D overload: a literal percent sign for percentage
                // charts, otherwise the first referenced cell's positive-number format.
                if (_isPercentage)
                {
                    axis.LabelFormatMask = "#0.'%'";
                }
                else
                {
                    try
                    {
                        int rowIndex = 0;
                        while (_series[0].Values[rowIndex].Value != null)
                        {
                            rowIndex++;
                        }
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[0].Values[rowIndex].Sheet].GetCell(_series[0].Values[rowIndex].Row, _series[0].Values[rowIndex].Column);
                        if (cell != null)
                        {
                            axis.LabelFormatMask = ExcelValueFormatter.ToSafeFormat(cell.FormatString.Split(';')[0]);
                        }
                    }
                    catch (Exception e)
                    { }
                }
            }
            else
            {
                // Category axes tick at every category (interval 1). Visible minor ticks, or minor
                // grid lines, give one minor tick between categories.
                if (format.TickFormat == null)
                {
                    tickDrawStyle = TickDrawStyle.None;
                    numMinorTick = 0;
                }
                else
                {
                    switch (format.TickFormat.MajorTickType)
                    {
                        case XLChartTickTypes.Cross:
                            tickDrawStyle = TickDrawStyle.None;
                            break;
                        case XLChartTickTypes.Inside:
                            tickDrawStyle = TickDrawStyle.AxisLeft;
                            break;
                        case XLChartTickTypes.Invisible:
                            tickDrawStyle = TickDrawStyle.None;
                            axis.TickSize = 0;
                            break;
                        case XLChartTickTypes.Outside:
                            tickDrawStyle = TickDrawStyle.AxisRight;
                            break;
                    }
                    switch (format.TickFormat.MinorTickType)
                    {
                        case XLChartTickTypes.Invisible:
                            numMinorTick = 0;
                            break;
                        default:
                            numMinorTick = 1;
                            break;
                    }
                }
                axis.MajorTickCount = 0;
                axis.MajorTickInterval = 1;
                if (format.MinorGridlineFormat != null)
                {
                    numMinorTick = 1;
                }
            }
            axis.MinorTicks = (int)numMinorTick;
            axis.TickDrawStyle = tickDrawStyle;
            if (format.AxisLineFormat != null)
            {
                axis.Color = format.AxisLineFormat.Color;
            }

            // A hidden axis line disables ticks and moves the labels off by setting LabelOffset to
            // int.MaxValue.
            if (!axis.AxisLineVisible)
            {
                axis.TickMode = TickMode.Disabled;
                axis.LabelOffset = int.MaxValue;
            }
        }

        /// <summary>
        /// Combines all source series into one library series, with each source series supplying
        /// one price component. Three series give High, Low and Close; otherwise the order is Open,
        /// High, Low, Close. Data points sit in slots 1 to n, with zero-valued padding points in
        /// slot 0 and slot n + 1 that are then hidden.
        /// </summary>
        private void AddStockData(GSNetWinChart wChart)
        {
            Series series = new Series();
            SeriesDrawing drawing = new SeriesDrawing(series);
            SeriesComponent component = SeriesComponent.High;
            _primaryMaxValue = 0;
            _primaryMinValue = 0;
            _secondaryMaxValue = 0;
            _secondaryMinValue = 0;
            for (int i = 0; i < _series.Count; i++)
            {
                // For five or more series the switch matches nothing from index 4 on, so later
                // series keep writing the Close component.
                if (_series.Count == 3)
                {
                    switch (i)
                    {
                        case 0:
                            component = SeriesComponent.High;
                            break;
                        case 1:
                            component = SeriesComponent.Low;
                            break;
                        case 2:
                            component = SeriesComponent.Close;
                            break;
                    }
                }
                else
                {
                    switch (i)
                    {
                        case 0:
                            component = SeriesComponent.Open;
                            break;
                        case 1:
                            component = SeriesComponent.High;
                            break;
                        case 2:
                            component = SeriesComponent.Low;
                            break;
                        case 3:
                            component = SeriesComponent.Close;
                            break;
                    }
                }

                // Only the first source series writes the leading pad, the category labels
                // (shifted by one slot) and the primary label series, since all series share the
                // same categories.
                if (i == 0)
                {
                    series.SetValue(component, 0, 0);
                    for (int j = 0; j < _series[i].Categories.Count; j++)
                    {
                        if (_series[i].Categories[j].Value == null)
                        {
                            XLCell cell = Worksheet.Workbook.WorkSheets[_series[i].Categories[j].Sheet].GetCell(_series[i].Categories[j].Row, _series[i].Categories[j].Column);
                            series.SetValue(SeriesComponent.Y, j + 1, cell.Value);
                        }
                        else
                        {
                            series.SetValue(SeriesComponent.Y, j + 1, _series[0].Categories[j].Value);
                        }
                    }
                    _primarySeries = series;
                }
                // Values go into slots 1 to n of the component, and the primary range is widened
                // from them. The range starts at 0, so it always includes 0.
                for (int j = 1; j <= _series[i].Values.Count; j++)
                {
                    if (_series[i].Values[j - 1].Value == null)
                    {
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[i].Values[j - 1].Sheet].GetCell(_series[i].Values[j - 1].Row, _series[i].Values[j - 1].Column);
                        series.SetValue(component, j, cell.Value);
                    }
                    else
                    {
                        series.SetValue(component, j, _series[i].Values[j - 1].Value);
                    }
                    if (series.GetValue(component, j) > _primaryMaxValue)
                    {
                        _primaryMaxValue = series.GetValue(component, j);
                    }
                    if (series.GetValue(component, j) < _primaryMinValue)
                    {
                        _primaryMinValue = series.GetValue(component, j);
                    }
                }
                // The trailing pad follows the first series' last point. With 5 values, slot 6 is
                // the pad.
                if (i == 0)
                {
                    series.SetValue(component, (_series[i].Values.Count + 1), 0);
                }
            }
            // Hides the two padding points, so only the real data points are drawn.
            drawing.HideDataPoint(0);
            drawing.HideDataPoint(_series[0].Values.Count + 1);
            // The first drop bar colours rising periods and the second falling ones. The candle
            // width is the first bar's gap divided by 7, so a gap of 150 gives 21.
            if (_axisParents[0].DropBars.Count > 0)
            {
                drawing.ColorCloseHigher = _axisParents[0].DropBars[0].AreaFormat.Foreground;
                drawing.ColorCloseLower = _axisParents[0].DropBars[1].AreaFormat.Foreground;
                drawing.CandleStickBoxWidth = _axisParents[0].DropBars[0].Gap / 7;
            }
            // For high-low-close charts each tick width is that series' marker line size divided
            // by 20, so 100 gives 5, or 0 without a marker format. A circle marker on the close
            // series switches the symbol to a circle shape.
            if (_series.Count == 3)
            {
                drawing.TickWidthHigh = 0;
                if (_series[0].DataFormats.Count > 0)
                {
                    if (_series[0].DataFormats[0].MarkerFormat != null)
                    {
                        drawing.TickWidthHigh = _series[0].DataFormats[0].MarkerFormat.LineSize / 20;
                    }
                }
                drawing.TickWidthLow = 0;
                if (_series[1].DataFormats.Count > 0)
                {
                    if (_series[1].DataFormats[0].MarkerFormat != null)
                    {
                        drawing.TickWidthLow = _series[1].DataFormats[0].MarkerFormat.LineSize / 20;
                    }
                }
                drawing.TickWidthClose = 0;
                if (_series[2].DataFormats.Count > 0)
                {
                    if (_series[2].DataFormats[0].MarkerFormat != null)
                    {
                        drawing.TickWidthClose = _series[2].DataFormats[0].MarkerFormat.LineSize / 20;
                        switch (_series[2].DataFormats[0].MarkerFormat.MarkerType)
                        {
                            case XLChartMarkerFormatTypes.Circle:
                                drawing.Symbol.Shape = SymbolShape.Circle;
                                drawing.Symbol.Type = SymbolType.Shape;
                                break;
                        }
                    }
                }
            }
            // The combined stock series is kept out of the legend.
            drawing.DisplayInLegend = false;
            wChart.Chart.SeriesDrawingList.Add(drawing);

        }

        /// <summary>
        /// Builds one library series per source series, storing categories in X and Y, values in A
        /// and bubble radii in B. It colours each point and widens the primary range by an estimate
        /// of each bubble's size, so bubbles near the edges stay inside the axis.
        /// </summary>
        private void AddBubbleData(GSNetWinChart wChart)
        {
            Series series = null;
            SeriesDrawing drawing = null;
            _primaryMaxValue = 0;
            _primaryMinValue = 0;
            _secondaryMaxValue = 0;
            _secondaryMinValue = 0;

            double maximumBubbleRadius = 0;
            // First pass finds the largest bubble radius across all series, which the sizing loop
            // below uses for scaling. A value that is not a boxed double throws on the cast and is
            // skipped by the catch.
            for (int i = 0; i < _series.Count; i++)
            {
                for (int j = 0; j < _series[i].BubbleRadius.Count; j++)
                {
                    try
                    {
                        if (_series[i].BubbleRadius[j].Value == null)
                        {
                            XLCell cell = Worksheet.Workbook.WorkSheets[_series[i].BubbleRadius[j].Sheet].GetCell(_series[i].BubbleRadius[j].Row, _series[i].BubbleRadius[j].Column);
                            if ((double)cell.Value > maximumBubbleRadius)
                            {
                                maximumBubbleRadius = (double)cell.Value;
                            }
                        }
                        else
                        {
                            if ((double)_series[i].BubbleRadius[j].Value > maximumBubbleRadius)
                            {
                                maximumBubbleRadius = (double)_series[i].BubbleRadius[j].Value;
                            }
                        }
                    }
                    catch (Exception e)
                    { }
                }
            }

            for (int i = 0; i < _series.Count; i++)
            {
                series = new Series();
                drawing = new SeriesDrawing(series);
                // Untitled series are named "Series" plus their number from _seriesIndexes, or
                // plus their position when the list is too short.
                if (_series[i].Title == null)
                {
                    if (i >= _seriesIndexes.Count)
                    {
                        series.SeriesName = "Series" + i;
                    }
                    else
                    {
                        series.SeriesName = "Series" + _seriesIndexes[i];
                    }
                }
                else
                {
                    series.SeriesName = _series[i].Title;
                }
                // Each category is written to both X and Y. Values read from cells are truncated
                // to an int, so 2.7 becomes 2, while literal values stay doubles. Categories that
                // are not doubles are left unset.
                for (int j = 0; j < _series[i].Categories.Count; j++)
                {
                    if (_series[i].Categories[j].Value == null)
                    {
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[i].Categories[j].Sheet].GetCell(_series[i].Categories[j].Row, _series[i].Categories[j].Column);
                        if (cell.Value.GetType() == typeof(double))
                        {
                            series.SetValue(SeriesComponent.X, j, (int)(double)cell.Value);
                            series.SetValue(SeriesComponent.Y, j, (int)(double)cell.Value);
                        }
                    }
                    else
                    {
                        if (_series[i].Categories[j].Value.GetType() == typeof(double))
                        {
                            series.SetValue(SeriesComponent.X, j, (double)_series[i].Categories[j].Value);
                            series.SetValue(SeriesComponent.Y, j, (double)_series[i].Categories[j].Value);
                        }
                    }
                }
                for (int j = 0; j < _series[i].Values.Count; j++)
                {
                    if (_series[i].Values[j].Value == null)
                    {
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[i].Values[j].Sheet].GetCell(_series[i].Values[j].Row, _series[i].Values[j].Column);
                        if (cell.Value.GetType() == typeof(double))
                        {
                            series.SetValue(SeriesComponent.A, j, (double)cell.Value);
                        }
                    }
                    else
                    {
                        if (_series[i].Values[j].Value.GetType() == typeof(double))
                        {
                            series.SetValue(SeriesComponent.A, j, (double)_series[i].Values[j].Value);
                        }
                    }
                }
                for (int j = 0; j < _series[i].BubbleRadius.Count; j++)
                {
                    if (_series[i].BubbleRadius[j].Value == null)
                    {
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[i].BubbleRadius[j].Sheet].GetCell(_series[i].BubbleRadius[j].Row, _series[i].BubbleRadius[j].Column);
                        if (cell.Value.GetType() == typeof(double))
                        {
                            series.SetValue(SeriesComponent.B, j, (double)cell.Value);
                        }
                    }
                    else
                    {
                        if (_series[i].BubbleRadius[j].Value.GetType() == typeof(double))
                        {
                            series.SetValue(SeriesComponent.B, j, (double)_series[i].BubbleRadius[j].Value);
                        }
                    }
                }
                XLChartSeriesDataFormat defaultFormat = null;
                XLChartSeriesDataFormat format = null;
                // The data format whose PointNumber is 0xFFFF is the series default, used for any
                // point without its own format.
                for (int j = 0; j < _series[i].DataFormats.Count; j++)
                {
                    if (_series[i].DataFormats[j].PointNumber == 0xFFFF)
                    {
                        defaultFormat = _series[i].DataFormats[j];
                        break;
                    }
                }

                // Loops over 1-based drawing indexes: drawing index j looks up the format for
                // point number j - 1 and falls back to the series default.
                for (int j = 1; j <= _series[i].BubbleRadius.Count; j++)
                {
                    format = defaultFormat;
                    for (int k = 0; k < _series[i].DataFormats.Count; k++)
                    {
                        if (_series[i].DataFormats[k].PointNumber == j - 1)
                        {
                            format = _series[i].DataFormats[k];
                            break;
                        }
                    }
                    drawing.SetDataPointMarkerFill(j, CreateBackground(format, i, defaultFormat));
                }
                drawing.MarkerOutlineEnabled = true;

                double xValue = 0;
                double radius = 0;
                // The largest bubble size is 12% of the smaller side of the plot. A 400 by 300
                // plot gives 300 × 0.24 / 2 = 36.
                double maxSize = (Math.Min(_axisParents[0].Position.Width, _axisParents[0].Position.Height) * 0.24) / 2;
                for (int j = 0; j < _series[i].Values.Count; j++)
                {
                    xValue = series.GetValue(SeriesComponent.A, j);
                    // Estimates the bubble's extent: radius 10 of a largest 20 with maxSize 36
                    // gives 0.18; at value 50 that becomes 0.09 × 50 = 4.5, plus 10% is 4.95, so
                    // the maximum may rise to 54.95. Points whose A value equals int.MaxValue are
                    // skipped.
                    if (xValue != int.MaxValue)
                    {
                        radius = series.GetValue(SeriesComponent.B, j) / maximumBubbleRadius * maxSize / 100;
                        radius = radius / 2 * xValue;
                        radius *= 1.1;
                        if (xValue + radius > _primaryMaxValue)
                        {
                            _primaryMaxValue = xValue + radius;
                        }
                        if (xValue - radius < _primaryMinValue)
                        {
                            _primaryMinValue = xValue - radius;
                        }
                    }
                }
                wChart.Chart.SeriesDrawingList.Add(drawing);
            }
            // Both 2D axes are set to linear mode for bubble plotting.
            wChart.Chart.Grid.AxisY.AxisMode = AxisMode.Linear;
            wChart.Chart.Grid.AxisX.AxisMode = AxisMode.Linear;
        }

        private void Add3DData(GSNetWinChart wChart)
        {
            for (int i = 0; i < _series.Count; i++)
            {
                AddData(wChart, i);
            }
        }

        private void AddData(GSNetWinChart wChart)
        {
            for (int i = 0; i < _series.Count; i++)
            {
                AddData(wChart, i);
            }
        }

        /// <summary>
        /// Builds the library series and drawing for one source series. It writes category labels
        /// and values, chooses the marker type from the chart-type record the series belongs to,
        /// applies per-point fills, symbols, labels and explosion, tracks ranges for the axis it
        /// maps to, and adds the drawing unless it is a non-first series of a plain pie.
        /// </summary>
        private void AddData(GSNetWinChart wChart, int seriesIndex)
        {
            bool draw = true;
            Series series = null;
            SeriesDrawing drawing = null;
            XLChartSeriesDataFormat format = null;
            XLChartSeriesDataFormat defaultFormat = null;
            series = new Series();
            // Untitled series at position 2 with _seriesIndexes [0, 3, 5] are named "Series5";
            // with only two entries in the list they are named "Series2".
            if (_series[seriesIndex].Title == null)
            {
                if (seriesIndex >= _seriesIndexes.Count)
                {
                    series.SeriesName = "Series" + seriesIndex;
                }
                else
                {
                    series.SeriesName = "Series" + _seriesIndexes[seriesIndex];
                }
            }
            else
            {
                series.SeriesName = _series[seriesIndex].Title;
            }
            drawing = new SeriesDrawing(series);
            drawing.MarkerOutlineEnabled = true;
            bool isShowAsHorizontal = false;
            // Horizontal bar types store points in reverse order. With 4 points, point 0 goes to
            // slot 3 and point 3 to slot 0; every later index in this method uses the same
            // mapping.
            switch (wChart.Chart.ChartType )
            {
                case ChartType.Bar:
                case ChartType.ClusterBar3D:
                case ChartType.StackedBar:
                case ChartType.PercentageStackedBar:
                case ChartType.Bar3D:
                case ChartType.StackedBar3D:
                case ChartType.PercentageStackedBar3D:
                case ChartType.ClusterStackedBar:
                case ChartType.ClusterStackedBar3D:
                    isShowAsHorizontal = true;
                    break;
            }
            if (_series[seriesIndex].Categories.Count != 0)
            {
                // Thins category labels to every pointMod-th one, based on the first series'
                // category count. For 30 categories the interval is 5, so labels are kept at
                // positions 0, 5, 10 and so on, and the others are set to null.
                double pointMod = XLChart.GenerateAutoInterval(_series[0].Categories.Count);
                // GenerateAutoInterval returns 0 when its loop cap is reached, for example with no
                // categories at all, so the step falls back to 1 and every label is kept.
                if (pointMod <= 0)
                {
                    pointMod = 1;
                }

                int tempCount = 0;
                for (int i = 0; i < _series[seriesIndex].Categories.Count; i++)
                {
                    if (_series[seriesIndex].Categories[i].Value == null)
                    {
                        XLCell cell = Worksheet.Workbook.WorkSheets[_series[seriesIndex].Categories[i].Sheet].GetCell(_series[seriesIndex].Categories[i].Row, _series[seriesIndex].Categories[i].Column);
                        if (cell == null)
                        {
                            series.SetValue(SeriesComponent.Y, isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, null);
                            wChart.Chart.Grid.AxisPie.SetUserLabel(isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, null);
                        }
                        else
                        {
                            if (tempCount == 0)
                            {
                                series.SetValue(SeriesComponent.Y, isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, cell.Value);
                            }
                            else
                            {
                                series.SetValue(SeriesComponent.Y, isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, null);
                            }
                            // Pie axis labels are set for every category whatever the thinning, so
                            // pie slices keep all their names.
                            wChart.Chart.Grid.AxisPie.SetUserLabel(isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, cell.Value);
                        }
                    }
                    else
                    {

                        if (tempCount == 0)
                        {
                            series.SetValue(SeriesComponent.Y, isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, _series[0].Categories[i].Value);
                        }
                        else
                        {
                            series.SetValue(SeriesComponent.Y, isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, null);
                        }
                        wChart.Chart.Grid.AxisPie.SetUserLabel(isShowAsHorizontal ? _series[seriesIndex].Categories.Count - i - 1 : i, _series[0].Categories[i].Value);
                    }
                    tempCount++;
                    if (tempCount >= pointMod)
                    {
                        tempCount = 0;
                    }
                }
            }
            else
            {
                // Without categories, the labels are the 1-based point numbers. With 3 horizontal
                // points, point 0 sits in slot 2 and is labelled 3.
                for (int i = 0; i < _series[seriesIndex].Values.Count; i++)
                {
                    series.SetValue(SeriesComponent.Y, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, (isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i) + 1);
                }
            }
            // A series belongs to every chart-type record whose ZOrder equals its ChartTypeIndex.
            // A record in group 1 maps the drawing to the prime axes and may supply
            // _secondarySeries; other groups map to the primary axes.
            for (int i = 0; i < _axisParents.Count; i++)
            {
                for (int j = 0; j < _axisParents[i].ChartTypes.Count; j++)
                {
                    if (_axisParents[i].ChartTypes[j].ZOrder == _series[seriesIndex].ChartTypeIndex)
                    {
                        if (i == 1)
                        {
                            if (_secondarySeries == null)
                            {
                                _secondarySeries = series;
                            }
                            drawing.MapToXPrime = true;
                            drawing.MapToYPrime = true;
                        }
                        else
                        {
                            if (_primarySeries == null)
                            {
                                _primarySeries = series;
                            }
                            drawing.MapToXPrime = false;
                            drawing.MapToYPrime = false;
                        }
                        // Each continue moves on to the next chart-type record, so when several
                        // records match, the last one processed sets the marker type.
                        switch (_axisParents[i].ChartTypes[j].Type)
                        {
                            case ChartTypes.XLChartTypes.Surface:
                                continue;
                            case ChartTypes.XLChartTypes.Bar:
                                // Bar series on a chart whose type lies in the Column to
                                // PercentageStackedBar3D range of the enum keep the default marker
                                // and are drawn by the chart type itself. Otherwise they are drawn
                                // as bar markers on a chart of another type.
                                if (wChart.Chart.ChartType >= ChartType.Column && wChart.Chart.ChartType <= ChartType.PercentageStackedBar3D)
                                {
                                    continue;
                                }
                                else
                                {
                                    drawing.MarkerType = MarkerType.Bar;
                                    continue;
                                }
                            case ChartTypes.XLChartTypes.Line:
                                drawing.MarkerType = MarkerType.LineMark;
                                continue;
                            case ChartTypes.XLChartTypes.Pie:
                                drawing.MarkerType = MarkerType.PieMark;
                                // A plain pie (donut size 0) draws only the first series; the
                                // drawings of later series are built but not added.
                                if (((XLChartTypePie)_axisParents[i].ChartTypes[j]).DonutSize == 0)
                                {
                                    if (seriesIndex == 0)
                                    {
                                        continue;
                                    }
                                    else
                                    {
                                        draw = false;
                                        continue;
                                    }
                                }
                                else
                                {
                                    // Donut rings share the space outside the hole. DonutSize 50
                                    // with 2 series gives a spacing of 25, so series 0 has a pie
                                    // size of 75 and series 1 a pie size of 100.
                                    int spacing = (100 - ((XLChartTypePie)_axisParents[i].ChartTypes[j]).DonutSize) / _series.Count;
                                    drawing.PieSize = ((XLChartTypePie)_axisParents[i].ChartTypes[j]).DonutSize + ((seriesIndex + 1) * spacing);
                                    drawing.DoughnutThickness = (int)(spacing / (drawing.PieSize / 100));
                                    continue;
                                }
                            case ChartTypes.XLChartTypes.Radar:
                                drawing.MarkerType = MarkerType.RadarSeries;
                                continue;
                            // Scatter series draw lines unless their line pattern is None. With
                            // pattern None they draw markers only, except when a series format is
                            // present.
                            case ChartTypes.XLChartTypes.Scatter:
                                if (_axisParents[i].ChartTypes[j].DataFormat == null)
                                {
                                    drawing.MarkerType = MarkerType.LineMark;
                                }
                                else if (_axisParents[i].ChartTypes[j].DataFormat.LineFormat.Pattern == XLChartLineFormatPatterns.None)
                                {
                                    if (_axisParents[i].ChartTypes[j].DataFormat.SeriesFormat != null)
                                    {
                                        drawing.MarkerType = MarkerType.LineMark;
                                    }
                                    else
                                    {
                                        drawing.MarkerType = MarkerType.Marker;
                                    }
                                }
                                else
                                {
                                    drawing.MarkerType = MarkerType.LineMark;
                                }
                                continue;
                        }

                    }
                }
            }

            for (int i = 0; i < _series[seriesIndex].DataFormats.Count; i++)
            {
                if (_series[seriesIndex].DataFormats[i].PointNumber == 0xFFFF)
                {
                    defaultFormat = _series[seriesIndex].DataFormats[i];
                    break;
                }
            }

            // Values go into the A component, with null for missing cells. Pie charts store
            // absolute values; a value that is not a boxed double throws on the cast and is stored
            // unchanged instead.
            for (int i = 0; i < _series[seriesIndex].Values.Count; i++)
            { 
                if (_series[seriesIndex].Values[i].Value == null)
                {
                    XLCell cell = Worksheet.Workbook.WorkSheets[_series[seriesIndex].Values[i].Sheet].GetCell(_series[seriesIndex].Values[i].Row, _series[seriesIndex].Values[i].Column);
                    if (cell == null)
                    {
                        series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, null);
                    }
                    else
                    {
                        if (_isPie)
                        {
                            try
                            {
                                series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, Math.Abs((double)cell.Value));
                            }
                            catch (Exception e)
                            {
                                series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, cell.Value);
                            }
                        }
                        else
                        {
                            series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, cell.Value);
                        }
                        
                       
                    }
                }
                else
                {
                    if (_isPie)
                    {
                        try
                        {
                            series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, Math.Abs((double)_series[seriesIndex].Values[i].Value));
                        }
                        catch (Exception e) 
                        {
                            series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, _series[seriesIndex].Values[i].Value);
                        } 
                    }
                    else
                    {
                        series.SetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i, _series[seriesIndex].Values[i].Value);
                    }
                    
                }

                // Widens the range of the axis the drawing is mapped to. Both ranges start at 0 in
                // InitalizeChart, so 0 stays inside them.
                if (drawing.MapToYPrime)
                {
                    if (series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i) > _secondaryMaxValue)
                    {
                        _secondaryMaxValue = series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i);
                    }
                    if (series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i) < _secondaryMinValue)
                    {
                        _secondaryMinValue = series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i);
                    }
                }
                else
                {
                    if (series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i) > _primaryMaxValue)
                    {
                        _primaryMaxValue = series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i);
                    }
                    if (series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i) < _primaryMinValue)
                    {
                        _primaryMinValue = series.GetValue(SeriesComponent.A, isShowAsHorizontal ? _series[seriesIndex].Values.Count - i - 1 : i);
                    }
                }
            }
            // Applies formatting point by point using the stored slot k. The point's own data
            // format is used, otherwise the series default.
            int k = 0;
            for (int j = 0; j < _series[seriesIndex].Values.Count; j++)
            {
                k = isShowAsHorizontal ? _series[seriesIndex].Values.Count - j - 1 : j;
                format = defaultFormat;
                for (int i = 0; i < _series[seriesIndex].DataFormats.Count; i++)
                {
                    if (_series[seriesIndex].DataFormats[i].PointNumber == k)
                    {
                        format = _series[seriesIndex].DataFormats[i];
                        break;
                    }
                }
                SetMarkerLabel(seriesIndex, k, drawing, format.AttachedMarker);
                switch (drawing.MarkerType)
                {
                    case MarkerType.PieMark:
                        // Pie slices pass the slot k, not the series index, together with an empty
                        // default. Slices without an area format therefore take successive palette
                        // entries k + 16.
                        drawing.SetDataPointMarkerFill(k, CreateBackground(format, k, new XLChartSeriesDataFormat()));
                        bool addDefault = false;
                        // Explodes a slice by its own pie format distance. When the point has no
                        // explode setting, the series default's pie format, if any, is used.
                        for (int i = 0; i < _series[seriesIndex].DataFormats.Count; i++)
                        {
                            if (_series[seriesIndex].DataFormats[i].PointNumber == k)
                            {
                                if (_series[seriesIndex].DataFormats[i].PieFormat == null)
                                {
                                    break;
                                }
                                else
                                {
                                    drawing.SetDataPointExplode(k, _series[seriesIndex].DataFormats[i].PieFormat.Distance);
                                    addDefault = true;
                                    break;
                                }
                            }
                        }
                        if (!addDefault)
                        {
                            if (defaultFormat.PieFormat != null)
                            {
                                drawing.SetDataPointExplode(k, defaultFormat.PieFormat.Distance);
                            }
                        }
                        break;
                    // Marker-only series: point fills come from marker formats, the series fill
                    // and line take the default marker colour, and per-point symbols are switched
                    // on.
                    case MarkerType.Marker:
                        drawing.SetDataPointMarkerFill(k, CreateBackgroundFromMarker(format, seriesIndex, defaultFormat));
                        drawing.MarkerFill.Color = CreateBackgroundFromMarker(defaultFormat, seriesIndex, defaultFormat).Color;
                        drawing.SetDataPointSymbol(k, CreateMarkerPointSymbol(format, seriesIndex, defaultFormat, drawing.MarkerFill.Color));
                        drawing.MarkerLine.Color = drawing.MarkerFill.Color;
                        drawing.SymbolsOn = true;
                        break;
                    // Line series draw symbols only when a matching chart-type record has no data
                    // format, or its marker type is not NoMarker, or its marker is automatic. The
                    // lines themselves are always on.
                    case MarkerType.LineMark:
                        bool lineSeriesFound = false;
                        for (int i = 0; i < _axisParents.Count; i++)
                        {
                            for (int j2 = 0; j2 < _axisParents[i].ChartTypes.Count; j2++)
                            {
                                if (_axisParents[i].ChartTypes[j2].ZOrder == _series[seriesIndex].ChartTypeIndex)
                                {
                                    if (_axisParents[i].ChartTypes[j2].DataFormat == null)
                                    {
                                        lineSeriesFound = true;
                                    }
                                    else
                                    {
                                        if (_axisParents[i].ChartTypes[j2].DataFormat.MarkerFormat.MarkerType != XLChartMarkerFormatTypes.NoMarker)
                                        {
                                            lineSeriesFound = true;
                                        }
                                        else if (_axisParents[i].ChartTypes[j2].DataFormat.MarkerFormat.IsAutoMarker)
                                        {
                                            lineSeriesFound = true;
                                        }
                                    }
                                }
                            }
                        }
                        if (lineSeriesFound)
                        {
                            drawing.SetDataPointMarkerFill(k, CreateBackground(format, seriesIndex, defaultFormat));
                            drawing.MarkerFill.Color = CreateBackgroundFromMarker(defaultFormat, seriesIndex, defaultFormat).Color;
                            drawing.SetDataPointSymbol(k, CreateMarkerPointSymbol(format, seriesIndex, defaultFormat, drawing.MarkerFill.Color));
                            drawing.SymbolsOn = true;
                        }
                        ApplyLineSettings(drawing, format, seriesIndex, defaultFormat);
                        drawing.LinesOn = true;
                        // Legend boxes switch to automatic mode once any line series is present,
                        // replacing the custom mode set in InitalizeChart.
                        wChart.Chart.Legend.BoxMode = LegendBoxMode.Automatic;
                        break;
                    // Other marker types, including the default bar and area drawing, take area
                    // fills per point and the default area colour for the whole series.
                    default:
                        drawing.SetDataPointMarkerFill(k, CreateBackground(format, seriesIndex, defaultFormat));
                        drawing.MarkerFill.Color = CreateBackground(defaultFormat, seriesIndex, defaultFormat).Color;
                        break;
                }
            }
            if (draw)
            {
                wChart.Chart.SeriesDrawingList.Add(drawing);
            }
        }

        /// <summary>
        /// Builds point labels from the attached-label format: category label, value and rounded
        /// percentage, joined with ", ". Each call rewrites the label of every point in the series,
        /// so the format from the last call decides the result. A label with no parts is set to
        /// null, which shows nothing.
        /// </summary>
        private void SetMarkerLabel(int seriesIndex, int index, SeriesDrawing sDrawing, XLChartAttachMarkerFormat format)
        {
            if (format == null)
            {
                return;
            }
            sDrawing.MarkerLabelsOn = true;
            sDrawing.PieLabelLocation = PieLabelLocation.All;
            String sLabel = "";
            // Total of all point values, used as the denominator for the percentages below.
            double total = 0;
            for (int j = 0; j < _series[seriesIndex].Values.Count; j++)
            {
                total = total + sDrawing.GetSeries().GetValue(SeriesComponent.A, j);
            }
            for (int j = 0; j < _series[seriesIndex].Values.Count; j++)
            {
                sLabel = "";
                if (format.IsShowLabel)
                {
                    sLabel = sDrawing.GetSeries().GetLabel(SeriesComponent.Y, j);
                }
                if (format.IsShowValue)
                {
                    if (sLabel.Length > 0)
                    {
                        sLabel = sLabel + ", ";
                    }
                    sLabel = sLabel + "" + sDrawing.GetSeries().GetValue(SeriesComponent.A, j);
                }
                if (format.IsShowPercent)
                {
                    if (sLabel.Length > 0)
                    {
                        sLabel = sLabel + ", ";
                    }
                    // Percentages are rounded half up: 30 of a total of 120 gives 25.5, shown as
                    // 25 %, and 1 of 3 gives 33.83, shown as 33 %.
                    sLabel = sLabel + ((int)(.5 + (sDrawing.GetSeries().GetValue(SeriesComponent.A, j) * 100) / total)) + " %";
                }
                if (sLabel.Length == 0)
                {
                    sLabel = null; 
                }
                sDrawing.SetUserMarkerLabel(j, sLabel);
            }
        }

        /// <summary>
        /// Recomputes the primary and secondary ranges from the drawings now on the chart.
        /// Percentage charts use 0 to 100, or -100 to 100 when an axis has negatives. Stacked
        /// charts use the per-point stack sums, widened by each series' own extremes. Other charts
        /// use the plain extremes. Every range includes 0.
        /// </summary>
        private void FindMaxAndMinValues(GSNetWinChart wChart)
        {
            if (this._isStockChart)
            {
                return;
            }
            double min = 0;
            double max = 0;

            if (_isPercentage)
            {
                _primaryMaxValue = 100;
                _secondaryMaxValue = 100;
                _primaryMinValue = 0;
                _secondaryMinValue = 0;
                for (int i = 0; i < wChart.Chart.SeriesDrawingList.Count; i++)
                {
                    SeriesDrawing drawing = wChart.Chart.GetSeriesDrawing(i);
                    // A percentage axis drops to -100 as soon as any drawing mapped to it contains
                    // a negative value.
                    drawing.GetSeries().FindMinMaxValues(SeriesComponent.A, 0, drawing.GetSeries().DataPointCount(SeriesComponent.A), out min, out max);
                    if (!drawing.MapToXPrime)
                    {
                        if (min < 0)
                        {
                            _primaryMinValue = -100;
                        }
                    }
                    else
                    {
                        if (min < 0)
                        {
                            _secondaryMinValue = -100;
                        }
                    }
                }
            }
            else if (_isStacked)
            {
                double tempMaxPrime = 0;
                double tempMaxPrime2 = 0;
                double tempMinPrime = 0;
                double tempMinPrime2 = 0;
                double cumulMinorPrime = 0;
                double cumulMinorPrime2 = 0;
                int size = 0;
                // Stack length is the longest series, so shorter series simply stop contributing
                // once their points run out.
                for (int i = 0; i < _series.Count; i++)
                {
                    if (_series[i].Values != null)
                    {
                        if (_series[i].Values.Count > size)
                        {
                            size = _series[i].Values.Count;
                        }
                    }
                }
                for (int j = 0; j < size; j++)
                {
                    cumulMinorPrime = 0;
                    cumulMinorPrime2 = 0;
                    for (int i = 0; i < wChart.Chart.GetSeriesCount(); i++)
                    {
                        SeriesDrawing drawing = wChart.Chart.GetSeriesDrawing(i);
                        // Only default-marker drawings count towards stacks, so line, pie or
                        // bar-marker overlays do not change the stack totals. Series [3, 4] and
                        // [5, -2] give sums 8 and 2.
                        if (drawing.MarkerType == MarkerType.Default && drawing.GetSeries().DataPointCount(SeriesComponent.A) > j)
                        {
                            if (!drawing.MapToXPrime)
                            {
                                cumulMinorPrime += drawing.GetSeries().GetValue(SeriesComponent.A, j);
                            }
                            else
                            {
                                cumulMinorPrime2 += drawing.GetSeries().GetValue(SeriesComponent.A, j);
                            }
                        }
                    }
                    if (cumulMinorPrime > tempMaxPrime)
                    {
                        tempMaxPrime = cumulMinorPrime;
                    }
                    if (cumulMinorPrime < tempMinPrime)
                    {
                        tempMinPrime = cumulMinorPrime;
                    }
                    if (cumulMinorPrime2 > tempMaxPrime2)
                    {
                        tempMaxPrime2 = cumulMinorPrime2;
                    }
                    if (cumulMinorPrime2 < tempMinPrime2)
                    {
                        tempMinPrime2 = cumulMinorPrime2;
                    }
                }
                _primaryMaxValue = tempMaxPrime;
                _secondaryMaxValue = tempMaxPrime2;
                _primaryMinValue = tempMinPrime;
                _secondaryMinValue = tempMinPrime2;
                // Widens the stacked range by each drawing's own extremes. In the example above,
                // the -2 lowers the minimum from 0 to -2 while the maximum stays 8.
                for (int i = 0; i < wChart.Chart.SeriesDrawingList.Count; i++)
                {
                    SeriesDrawing drawing = wChart.Chart.GetSeriesDrawing(i);
                    drawing.GetSeries().FindMinMaxValues(SeriesComponent.A, 0, drawing.GetSeries().DataPointCount(SeriesComponent.A), out min, out max);
                    if (!drawing.MapToXPrime)
                    {
                        if (min < _primaryMinValue)
                        {
                            _primaryMinValue = min;
                        }
                        if (max > _primaryMaxValue)
                        {
                            _primaryMaxValue = max;
                        }
                    }
                    else
                    {
                        if (min < _secondaryMinValue)
                        {
                            _secondaryMinValue = min;
                        }
                        if (max > _secondaryMaxValue)
                        {
                            _secondaryMaxValue = max;
                        }
                    }
                }
            }
            else
            {
                // Plain charts take the smallest and largest value per axis, starting from 0.
                // Values from 5 to 9 give a range of 0 to 9.
                _primaryMaxValue = 0;
                _secondaryMaxValue = 0;
                _primaryMinValue = 0;
                _secondaryMinValue = 0;
                for (int i = 0; i < wChart.Chart.SeriesDrawingList.Count; i++)
                {
                    SeriesDrawing drawing = wChart.Chart.GetSeriesDrawing(i);
                    drawing.GetSeries().FindMinMaxValues(SeriesComponent.A, 0, drawing.GetSeries().DataPointCount(SeriesComponent.A), out min, out max);
                    if (!drawing.MapToXPrime)
                    {
                        if (min < _primaryMinValue)
                        {
                            _primaryMinValue = min;
                        }
                        if (max > _primaryMaxValue)
                        {
                            _primaryMaxValue = max;
                        }
                    }
                    else
                    {
                        if (min < _secondaryMinValue)
                        {
                            _secondaryMinValue = min;
                        }
                        if (max > _secondaryMaxValue)
                        {
                            _secondaryMaxValue = max;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds every annotation that has text, then the chart title. A generated title is used
        /// only when there is exactly one series: it takes that series' title with the default font
        /// and colour. A non-generated title is added whatever its text.
        /// </summary>
        private void AddAnnotations(GSNetWinChart wChart)
        {
            for (int i = 0; i < _annotations.Count; i++)
            {
                if (_annotations[i].Text.Length > 0)
                {
                    AddAnnotation(wChart, _annotations[i]);
                }
            }
            if (_chartTitle.IsGenerated)
            {
                if (_series.Count == 1)
                {
                    _chartTitle.Text = _series[0].Title;
                }
                else 
                {
                    return;
                }
                _chartTitle.FontIndex = _defaultText.FontIndex;
                _chartTitle.Color = _defaultText.Color;
                AddAnnotation(wChart, _chartTitle);
            }
            else
            {
                AddAnnotation(wChart, _chartTitle);
            }
        }

        /// <summary>
        /// Converts one text item into a library annotation at its stored position and size, with
        /// centred text, converted rotation, its font and colour, and a transparent or solid
        /// background.
        /// </summary>
        private void AddAnnotation(GSNetWinChart wChart, XLChartText annotation)
        {
            Annotation a = null;
            // Nudges the position up and left in proportion to where it sits, by up to 10 pixels.
            // X 300 in a 600-wide chart gives 10 × 0.5 + 0.5 = 5.5, truncated to 5, so the
            // annotation moves to X 295.
            float shiftX = (10f * ((float)annotation.Position.X / (float)_chartLocation.Width)) + 0.5f;
            float shiftY = (10f * ((float)annotation.Position.Y / (float)_chartLocation.Height)) + 0.5f;
            a = new Annotation();
            a.Text = annotation.Text;
            a.TextFormat.RotateAngle = FixRotation(annotation.Rotation);
            a.Size = new Size(annotation.Position.Width, annotation.Position.Height);
            a.Location = new Point(annotation.Position.X - (int)shiftX, annotation.Position.Y - (int)shiftY);
            a.TextFormat.HorizontalAlignment = StringAlignment.Center;
            a.TextFormat.VerticalAlignment = StringAlignment.Center;
            // Font index 0 means the default text font. Other indexes are 1-based into
            // Workbook.Fonts.
            if (annotation.FontIndex == 0)
            {
                a.TextFormat.Font = this.Worksheet.Workbook.Fonts[_defaultText.FontIndex - 1].ToFont();
            }
            else
            {
                a.TextFormat.Font = this.Worksheet.Workbook.Fonts[annotation.FontIndex - 1].ToFont();
            }
            a.TextFormat.Color = annotation.Color;

            // A transparent background is set to full transparency rather than given a colour.
            if (annotation.Background == Color.Transparent)
            {
                a.Background.Transparency = 100;
            }
            else
            {
                a.Background.Color = annotation.Background;
            }
    

            wChart.Chart.AnnotationList.Add(a);
        }

        /// <summary>
        /// Shows and places the legend when it is visible, with the same proportional position
        /// shift as annotations. It then measures the widest entry to decide how many columns fit
        /// in the legend width.
        /// </summary>
        private void AddLegend(GSNetWinChart wChart)
        {
            if (!_legend.IsVisible)
            {
                return;
            }
            float shiftX = (10f * ((float)_legend.Position.X / (float)_chartLocation.Width)) + 0.5f;
            float shiftY = (10f * ((float)_legend.Position.Y / (float)_chartLocation.Height)) + 0.5f;
            wChart.Chart.Legend.IsVisible = true;
            wChart.Chart.Legend.Location = new Point(_legend.Position.X - (int)shiftX, _legend.Position.Y - (int)shiftY);
            wChart.Chart.Legend.Size = new Size(_legend.Position.Width, _legend.Position.Height);
            wChart.Chart.Legend.BoxAlignment = LegendBoxAlignment.Left;
            wChart.Chart.Legend.DisplayHorizontal = false;
            wChart.Chart.Legend.TextFormat.HorizontalAlignment = StringAlignment.Center;
            wChart.Chart.Legend.TextFormat.TextTrimmingMode = StringTrimming.Character;
            wChart.Chart.Legend.MarginBottom = 1;
            wChart.Chart.Legend.MarginTop = 1;
            wChart.Chart.Legend.MarginLeft = 1;
            wChart.Chart.Legend.MarginRight = -10;
            wChart.Chart.Legend.TextFormat.HorizontalAlignment = StringAlignment.Near;
            wChart.Chart.Legend.TextFormat.Font = this.Worksheet.Workbook.Fonts[_defaultText.FontIndex - 1].ToFont();
            wChart.Chart.Legend.TextFormat.Color = _defaultText.Color;
            float maxWidth = 0;
            float curWidth = 0;
            Graphics g = wChart.CreateGraphics();
            // Entry text depends on what the legend lists: series titles for bubble charts, each
            // point's category label when there is a single drawing, and drawing names otherwise.
            if (this._isBubbleChart)
            {
                for (int i = 0; i < _series.Count; i++ )
                {
                    SizeF size = g.MeasureString(_series[i].Title, wChart.Chart.Legend.TextFormat.Font);
                    curWidth = size.Width;
                    if (curWidth > maxWidth)
                    {
                        maxWidth = curWidth;
                    }
                }
            }
            else
            {
                if (wChart.Chart.SeriesDrawingList.Count == 1)
                {
                    for (int i = 0; i < wChart.Chart.GetSeriesDrawing(0).GetSeries().DataPointCount(SeriesComponent.A); i++)
                    {
                        string text = wChart.Chart.GetSeriesDrawing(0).GetSeries().GetLabel(SeriesComponent.Y, i);
                        SizeF size = g.MeasureString(text, wChart.Chart.Legend.TextFormat.Font);
                        curWidth = size.Width;
                        if (curWidth > maxWidth)
                        {
                            maxWidth = curWidth;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < wChart.Chart.SeriesDrawingList.Count; i++)
                    {
                        curWidth = g.MeasureString(wChart.Chart.GetSeriesDrawing(i).SeriesName, wChart.Chart.Legend.TextFormat.Font).Width;
                        if (curWidth > maxWidth)
                        {
                            maxWidth = curWidth;
                        }
                    }
                }
            }
            float adjustMaxWidth = maxWidth;
            maxWidth = adjustMaxWidth + (wChart.Chart.Legend.BoxSize.Width + 10);
            // Column width is the widest text plus the box width and 10. Text 42 wide with the
            // 8-pixel box gives 60, so a legend 130 wide holds 130 / 60 = 2 columns.
            wChart.Chart.Legend.NumberOfColumns = _legend.Position.Width / (int)maxWidth;
        }

        /// <summary>
        /// Maps spreadsheet line patterns to GDI+ dash styles, with Solid for None and for anything
        /// unmatched. Callers decide visibility from the pattern separately.
        /// </summary>
        private static System.Drawing.Drawing2D.DashStyle FixStyle(XLChartLineFormatPatterns style)
        {
            switch (style)
            {
                case XLChartLineFormatPatterns.None:
                    return System.Drawing.Drawing2D.DashStyle.Solid;
                case XLChartLineFormatPatterns.Solid:
                    return System.Drawing.Drawing2D.DashStyle.Solid;
                case XLChartLineFormatPatterns.Dot:
                    return System.Drawing.Drawing2D.DashStyle.Dot;
                case XLChartLineFormatPatterns.DashDotDot:
                    return System.Drawing.Drawing2D.DashStyle.DashDotDot;
                case XLChartLineFormatPatterns.DashDot:
                    return System.Drawing.Drawing2D.DashStyle.DashDot;
                case XLChartLineFormatPatterns.Dash:
                    return System.Drawing.Drawing2D.DashStyle.Dash;
                default:
                    return System.Drawing.Drawing2D.DashStyle.Solid;
            }
        }

        /// <summary>
        /// Converts spreadsheet text rotation to the library angle: 0 stays 0, values up to 90
        /// become 360 minus the value (45 gives 315, 90 gives 270), and larger values drop by 90
        /// (135 gives 45, 180 gives 90).
        /// </summary>
        private static int FixRotation(int rotation)
        {
            if (rotation == 0)
            {
                return 0;
            }
            else if (rotation <= 90)
            {
                return 360 - rotation;
            }
            else
            {
                return rotation - 90;
            }
        }

        #endregion

        #region STATIC
        /// <summary>
        /// Rounds a maximum up to the next interval, adding one more interval when the remainder is
        /// more than half an interval. With interval 5: 21 gives 25, 20 gives 25, and 23 gives 30.
        /// An interval of 0 gives NaN, because a double remainder by 0 is NaN.
        /// </summary>
        public static double GenerateAutoMax(double maxValue, double interval)
        {
            double generatedMax = 0;
            generatedMax = maxValue - (maxValue % interval) + interval;

            if ((maxValue % interval) > (float)interval / 2)
            {
                generatedMax += interval;
            }
            return generatedMax;
        }

        /// <summary>
        /// Picks an axis interval from the 1, 2, 5 sequence so that the range spans about nine
        /// intervals or fewer. Ranges below 5 step down through decimal fractions; larger ranges
        /// step up through whole numbers. Each loop stops after a million passes and returns 0.
        /// </summary>
        public static double GenerateAutoInterval(double range)
        {
            double interval = 0;
            // Small ranges try 1, 0.5, 0.2, 0.1, 0.05 and so on, and keep the last candidate
            // before the next one times 9 drops below the range. A range of 2 gives 0.5 and a
            // range of 4.6 gives 1. The float literal makes the fractional steps only close to
            // exact tenths.
            if (range < 5)
            {
                double intervalTemp = 1;
                double iterator = 1;
                double exponent = .1f;
                int counter = 0;
                int count = 0;
                do
                {
                    intervalTemp = iterator;
                    count++;
                    // A range of 0 or below never ends the loop, because the candidates shrink
                    // towards 0 and still satisfy the test. This cap returns 0 in that case.
                    if (count > 1000000)
                    {
                        return interval;
                    }
                    switch (counter % 3)
                    { 
                        case 2:
                            iterator = 1 * exponent;
                            counter = 0;
                            exponent /= 10;
                            break;
                        case 1:
                            iterator = 2 * exponent;
                            counter++;
                            break;
                        case 0:
                            iterator = 5 * exponent;
                            counter++;
                            break;
                    }
                }
                while ((iterator) * 9 >= range);
                interval = intervalTemp;
            }
            else
            {
                // Large ranges try 1, 2, 5, 10, 20, 50 and so on, and stop at the first candidate
                // whose ninefold exceeds the range. A range of 100 gives 20, since 10 × 9 = 90 is
                // still within it, and a range of 5 gives 1.
                int intervalTemp = 1;
                int iterator = 1;
                int counter = 0;
                int count = 0;
                do
                {
                    count++;
                    if (count > 1000000)
                    {
                        return interval;
                    }
                    switch (counter % 3)
                    {
                        case 0:
                            intervalTemp = iterator;
                            counter++;
                            break;
                        case 1:
                            intervalTemp = 2 * iterator;
                            counter++;
                            break;
                        case 2:
                            intervalTemp = 5 * iterator;
                            counter = 0;
                            iterator *= 10;
                            break;
                    }
                }
                while (intervalTemp * 9 <= range);
                interval = intervalTemp;
            }
            return interval;
        }
        #endregion
    }
}
