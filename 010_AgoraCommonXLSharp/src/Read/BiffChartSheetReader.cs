/*
 * Turns the chart records of a BIFF workbook stream into an XLChart attached to a worksheet. Read
 * builds a reader around the shared BiffWorkbookReader and runs LoadWorksheet. LoadWorksheet pulls
 * records one at a time until the stream ends or an EOF record is met, wraps each in a typed
 * record object and copies its settings into the chart model. Which part of the chart a record
 * updates depends on a stack of open contexts (series, axis, frame, text and so on), pushed by
 * certain records and popped at each Chart_End. It also depends on the most recent series, axis
 * parent, axis format and text. SetSeriesData expands the sheet references of linked series
 * formulas into lists of cell positions, and every record read is handed back to the workbook
 * reader with its nesting depth.
 */
namespace Agora.Common.XLSharp.Read
{
    using System;
    using System.Collections.Generic;
    using Agora.Common.XLSharp.Read.Records;
    using Agora.Common.XLSharp.Read.Records.Chart;
    using Agora.Common.XLSharp.Read.Records.Formulas;
    using Agora.Common.XLSharp.Read.Records.Worksheet;
    using Agora.Common.XLSharp.Read.Records.Worksheet.Cells;
    using Agora.Common.XLSharp.XLCharting;
    using Agora.Common.XLSharp.XLCharting.ChartTypes;
    using Agora.Common.XLSharp.XLCharting.Formats;

    /// <summary>This object holds the logic to read a chart sheet.</summary>
    internal class BiffChartSheetReader
    {
        /// <summary>
        /// Pixel offset added to the X and Y of the legend and of text items after scaling, so a
        /// legend whose scaled X is 0 lands at 5.
        /// </summary>
        private const int ChartPadding = 5;
        /// <summary>
        /// Multiplier applied to the width and height from the Chart record. A width of 300 becomes
        /// (int)(300 * 1.3333333333) = 399, because the cast truncates 399.99999999.
        /// </summary>
        private const double ChartSizeScale = 1.3333333333;
        /// <summary>
        /// Sheet that receives the new chart; its Workbook also resolves the sheet references of
        /// linked series data.
        /// </summary>
        private XLWorksheet _worksheet;
        /// <summary>
        /// Source of records: LoadWorksheet advances it with Next and feeds every parsed record
        /// back through AddRecord.
        /// </summary>
        private BiffWorkbookReader _fileReader;
        /// <summary>
        /// Drawing object record, passed unchanged to the XLChart constructor.
        /// </summary>
        private BiffObjRecord _obj;

        /// <summary>
        /// Private, so instances come only from Read, which calls LoadWorksheet once right after
        /// construction.
        /// </summary>
        private BiffChartSheetReader(BiffWorkbookReader fileReader, XLWorksheet worksheet, BiffObjRecord obj)
        {
            this._fileReader = fileReader;
            this._worksheet = worksheet;
            this._obj = obj;
        }

        /// <summary>loads this worksheet into memory from the file.</summary>
        protected void LoadWorksheet()
        {
            // Starts from the record the reader is already positioned on. That record is not
            // processed itself, because the loop calls Next before the switch, but its code is
            // checked so that a reader already sitting on EOF reads nothing.
            BiffRecord record = this._fileReader.Current;

            // Typed wrapper of the current record. Every switch branch assigns it, so the
            // ChartDepth and AddRecord steps after the switch always have a record to work on.
            BiffBaseRecord baseRecord = null;

            // Nesting depth stamped on each record. A Chart_Begin raises it by 3 only after the
            // Begin record itself is stored, and a Chart_End lowers it by 3 before the End record
            // is stored. A Begin and its End therefore share a depth and the records between them
            // sit 3 deeper: Begin at 0, children at 3, End back at 0.
            int currentDepth = 0;
            bool hasChildren = false;
            int iniSubDepth = 0;

            // Built from the worksheet and the drawing object before any chart record is seen; its
            // size comes later from the Chart record.
            XLChart chart = new XLChart(this._worksheet, this._obj);
            // Most recent series, axis parent and axis. Later records that belong to one of them
            // write into these variables, so each stays the target until a newer Series,
            // AxisParent or Axis record replaces it.
            XLChartSeries series = null;
            XLChartAxisParent chartType = null;
            XLChartAxisFormat axisFormat = null;

            // Z order from the latest ChartFormat record, copied into every chart type created
            // until the next ChartFormat.
            int zOrder = 0;
            // Set by AxisLineFormat and read by the next LineFormat inside an axis to pick which
            // line that record describes; it is not reset after use.
            XLChartLineFormatModes lineFormatMode = XLChartLineFormatModes.Nothing;

            // Raised by a DefaultText record in All mode and cleared by the next Text record,
            // which then fills chart.DefaultText instead of a title or annotation.
            bool isDefaultText = false;
            // Text item targeted by FontX, ObjectLink and SeriesText while Text is the innermost
            // context. It may be null when the Text record appeared in a context with no matching
            // target.
            XLChartText text = null;

            // Stack of open contexts: the last element is the innermost block and the one before
            // it is its parent. Series, AxisParent, Axis, ChartFormat, DataFormat, DropBar, Frame,
            // Legend, LegendXN and Text records push, and each Chart_End pops one entry. Most
            // branches read the last element without checking the count, so they throw
            // ArgumentOutOfRangeException when no context is open.
            List<XLChartSettingModes> modeAreas = new List<XLChartSettingModes>();

            // The chart joins the worksheet's list before any records are read, so it stays there
            // even if a later record throws.
            this._worksheet.Charts.Add(chart);

            // Stops at the end of the stream or right after an EOF record has gone through the
            // switch and been stored like any other record.
            while (!this._fileReader.EOF && record.Code != (int)BiffRecordCodes.EOF)
            {
                // Advances first, so each pass handles a fresh record and the loop condition sees
                // the record just processed.
                record = this._fileReader.Next();

                switch ((BiffRecordCodes)record.Code)
                {
                    // Marks the chart as 3D and copies the view settings; nothing here depends on
                    // the context stack.
                    case BiffRecordCodes.Chart_3D:
                        baseRecord = new Chart3DRecord(record);
                        chart.Is3D = true;
                        chart.ThreeD.Depth = ((Chart3DRecord) baseRecord).Depth;
                        chart.ThreeD.DistanceToEye = ((Chart3DRecord) baseRecord).DistanceToEye;
                        chart.ThreeD.Elevation = ((Chart3DRecord) baseRecord).Elevation;
                        chart.ThreeD.Gap = ((Chart3DRecord) baseRecord).Gap;
                        chart.ThreeD.Height = ((Chart3DRecord) baseRecord).Height;
                        chart.ThreeD.IsCluster = ((Chart3DRecord) baseRecord).IsCluster;
                        chart.ThreeD.IsPerspective = ((Chart3DRecord) baseRecord).IsPerspective;
                        chart.ThreeD.IsScaling = ((Chart3DRecord) baseRecord).IsScaling;
                        chart.ThreeD.IsTwoDWalls = ((Chart3DRecord) baseRecord).IsTwoDWalls;
                        chart.ThreeD.Rotation = ((Chart3DRecord)baseRecord).Rotation;
                        break;
                    // Links one part of a series to data. It is only acted on when Series is the
                    // innermost context. TitleOrText links are ignored, and the other three modes
                    // need a sheet-linked reference with a formula before SetSeriesData adds cells
                    // to the current series.
                    case BiffRecordCodes.Chart_AI:
                        baseRecord = new ChartAIRecord(record);
                        ChartAIRecord ref_ChartAI = (ChartAIRecord)baseRecord;

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Series)
                        {
                            switch (ref_ChartAI.LinkMode)
                            {
                                case XLChartAILinkModes.TitleOrText:
                                    break;
                                case XLChartAILinkModes.Categories:
                                    // An unlinked or formula-less link adds nothing, so the series
                                    // list for that mode stays as it was.
                                    if (ref_ChartAI.ReferenceMode == XLChartAIReferenceTypes.LinkedToSheet && ref_ChartAI.Formula != null)
                                    {
                                        BiffChartSheetReader.SetSeriesData(this._worksheet.Workbook, series, ref_ChartAI.Formula, ref_ChartAI.LinkMode);
                                    }
                                    break;
                                case XLChartAILinkModes.Values:
                                    if (ref_ChartAI.ReferenceMode == XLChartAIReferenceTypes.LinkedToSheet && ref_ChartAI.Formula != null)
                                    {
                                        BiffChartSheetReader.SetSeriesData(this._worksheet.Workbook, series, ref_ChartAI.Formula, ref_ChartAI.LinkMode);
                                    }
                                    break;
                                case XLChartAILinkModes.BubbleRadius:
                                    if (ref_ChartAI.ReferenceMode == XLChartAIReferenceTypes.LinkedToSheet && ref_ChartAI.Formula != null)
                                    {
                                        BiffChartSheetReader.SetSeriesData(this._worksheet.Workbook, series, ref_ChartAI.Formula, ref_ChartAI.LinkMode);
                                    }
                                    break;
                            }
                        }
                        break;
                    // Area chart type, appended to the current axis parent with the current z
                    // order. It needs an earlier AxisParent record, since chartType starts null.
                    case BiffRecordCodes.Chart_Area:
                        baseRecord = new ChartAreaRecord(record);
                        var area = new XLChartTypeArea();

                        area.HasShadow = ((ChartAreaRecord)baseRecord).HasShadow;
                        area.IsInPercentage = ((ChartAreaRecord)baseRecord).IsInPercentage;
                        area.IsStacked = ((ChartAreaRecord)baseRecord).IsStacked;
                        area.ZOrder = zOrder;

                        chartType.ChartTypes.Add(area);

                        break;
                    case BiffRecordCodes.Chart_AreaFormat:
                        // Fill settings whose target depends on the innermost context and, for
                        // frames and data formats, on the context beneath it.
                        baseRecord = new ChartAreaFormatRecord(record, this._fileReader.Workbook.Settings.IsBiff8);

                        XLChartAreaFormat areaFormat = null;

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Frame)
                        {
                            // A frame with nothing around it (stack count 1) is the chart's outer
                            // frame. Inside an axis parent it is the plot frame, and inside a
                            // legend it is the legend frame.
                            if (modeAreas.Count == 1)
                            {
                                areaFormat = chart.FrameFormat.AreaFormat;
                            }
                            else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.AxisParent)
                            {
                                areaFormat = chartType.FrameFormat.AreaFormat;
                            }
                            else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Legend)
                            {
                                areaFormat = chart.Legend.FrameFormat.AreaFormat;
                            }
                        }
                        else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DataFormat)
                        {
                            // Under a series, the fill belongs to the series' newest data format
                            // and is created on first use. Under a ChartFormat it belongs to the
                            // newest chart type's data format, and both that data format and its
                            // fill are created on demand.
                            if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Series)
                            {
                                if (series.DataFormats[series.DataFormats.Count - 1].AreaFormat == null)
                                {
                                    series.DataFormats[series.DataFormats.Count - 1].AreaFormat = new XLChartAreaFormat();
                                }

                                areaFormat = series.DataFormats[series.DataFormats.Count - 1].AreaFormat;
                            }
                            else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.ChartFormat)
                            {
                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat = new XLChartSeriesDataFormat();
                                }

                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.AreaFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.AreaFormat = new XLChartAreaFormat();
                                }

                                areaFormat = chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.AreaFormat;
                            }
                        }
                        else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DropBar)
                        {
                            // A drop bar fill is used as the newest drop bar holds it; it is not
                            // created here.
                            areaFormat = chartType.DropBars[chartType.DropBars.Count - 1].AreaFormat;
                        }
                        else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            // Inside an axis a new fill replaces any earlier one, so only the last
                            // AreaFormat in an axis block is kept.
                            axisFormat.AreaFormat = new XLChartAreaFormat();
                            areaFormat = axisFormat.AreaFormat;
                        }

                        // Any other context leaves areaFormat null. The record is then only
                        // reported on the console, and it is still stored after the switch.
                        if (areaFormat != null)
                        {
                            areaFormat.Foreground = ((ChartAreaFormatRecord)baseRecord).ForegroundColour;
                            areaFormat.Background = ((ChartAreaFormatRecord)baseRecord).BackgroundColour;
                            areaFormat.BackgroundIndex = ((ChartAreaFormatRecord) baseRecord).BackgroundColourIndex;
                            areaFormat.ForegroundIndex = ((ChartAreaFormatRecord) baseRecord).ForegroundColourIndex;
                            areaFormat.IsInvertNeg = ((ChartAreaFormatRecord)baseRecord).IsInvertNeg;
                            areaFormat.Pattern = ((ChartAreaFormatRecord)baseRecord).Pattern;
                            areaFormat.IsAutoFormat = ((ChartAreaFormatRecord)baseRecord).IsAutomaticFormat;
                        }
                        else
                        {
                            Console.WriteLine("Found Null Area Format");
                        }

                        areaFormat = null;

                        break;
                    case BiffRecordCodes.Chart_AttachedLabel:
                        // Label flags apply only inside a data format. They go to the current
                        // series' newest data format and replace any earlier attached marker.
                        baseRecord = new ChartAttachedLabelRecord(record);
                        XLChartAttachMarkerFormat attachedMarker = null;

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DataFormat)
                        {
                            series.DataFormats[series.DataFormats.Count - 1].AttachedMarker = new XLChartAttachMarkerFormat();
                            attachedMarker = series.DataFormats[series.DataFormats.Count - 1].AttachedMarker;
                        }

                        if (attachedMarker != null)
                        {
                            attachedMarker.IsShowBubbleSized = ((ChartAttachedLabelRecord)baseRecord).IsShowBubbleSized;
                            attachedMarker.IsShowLabel = ((ChartAttachedLabelRecord)baseRecord).IsShowLabel;
                            attachedMarker.IsShowLabelPercent = ((ChartAttachedLabelRecord)baseRecord).IsShowLabelPercent;
                            attachedMarker.IsShowPercent = ((ChartAttachedLabelRecord)baseRecord).IsShowPercent;
                            attachedMarker.IsShowValue = ((ChartAttachedLabelRecord)baseRecord).IsShowValue;
                            attachedMarker.IsSmoothedLine = ((ChartAttachedLabelRecord)baseRecord).IsSmoothedLine;
                        }
                        else
                        {
                            Console.WriteLine("Found Null Attached Marker");
                        }
                        break;
                    case BiffRecordCodes.Chart_Axcext:
                        // Category axis extent. Inside an axis it gives the axis a fresh options
                        // object; outside one the record is only stored.
                        baseRecord = new ChartAXCEXTRecord(record);

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            axisFormat.AxisOptions = new XLChartAxisOptions();
                            axisFormat.AxisOptions.CategoryMin = ((ChartAXCEXTRecord)baseRecord).CategoryMinimum;
                            axisFormat.AxisOptions.BaseUnit = ((ChartAXCEXTRecord)baseRecord).BaseUnit;
                            axisFormat.AxisOptions.CategoryMax = ((ChartAXCEXTRecord)baseRecord).CategoryMaximum;
                            axisFormat.AxisOptions.CrossDate = ((ChartAXCEXTRecord)baseRecord).CrossDate;
                            axisFormat.AxisOptions.IsAutoBase = ((ChartAXCEXTRecord)baseRecord).IsAutoBase;
                            axisFormat.AxisOptions.IsAutoCross = ((ChartAXCEXTRecord)baseRecord).IsAutoCross;
                            axisFormat.AxisOptions.IsAutoDate = ((ChartAXCEXTRecord)baseRecord).IsAutoDate;
                            axisFormat.AxisOptions.IsAutoMajor = ((ChartAXCEXTRecord)baseRecord).IsAutoMajor;
                            axisFormat.AxisOptions.IsAutoMax = ((ChartAXCEXTRecord)baseRecord).IsAutoMax;
                            axisFormat.AxisOptions.IsAutoMin = ((ChartAXCEXTRecord)baseRecord).IsAutoMin;
                            axisFormat.AxisOptions.IsAutoMinor = ((ChartAXCEXTRecord)baseRecord).IsAutoMinor;
                            axisFormat.AxisOptions.IsDateAxis = ((ChartAXCEXTRecord)baseRecord).IsDateAxis;
                            axisFormat.AxisOptions.MajorCategory = ((ChartAXCEXTRecord)baseRecord).MajorCategory;
                            axisFormat.AxisOptions.MajorUnit = ((ChartAXCEXTRecord)baseRecord).MajorUnits;
                            axisFormat.AxisOptions.MinorCategory = ((ChartAXCEXTRecord)baseRecord).MinorCategory;
                            axisFormat.AxisOptions.MinorUnit = ((ChartAXCEXTRecord)baseRecord).MinorUnits;
                        }

                        break;
                    // Parsed and stored only; the chart model takes nothing from it.
                    case BiffRecordCodes.Chart_AxesUsed:
                        baseRecord = new ChartAxesUsedRecord(record);

                        break;
                    case BiffRecordCodes.Chart_Axis:
                        // Pushes Axis whether or not an axis format is made. With no axis parent
                        // yet, axisFormat keeps its previous value, so the axis records in this
                        // block go to the earlier axis or meet null.
                        baseRecord = new ChartAxisRecord(record);
                        modeAreas.Add(XLChartSettingModes.Axis);

                        if (chartType != null)
                        {
                            axisFormat = new XLChartAxisFormat();
                            axisFormat.Type = ((ChartAxisRecord)baseRecord).AxisType;
                            chartType.AxisFormats.Add(axisFormat);
                        }

                        break;
                    case BiffRecordCodes.Chart_AxisLineFormat:
                        // Only records the kind of line; the LineFormat record that follows reads
                        // lineFormatMode to decide where its colour and weight go. A Format of 0
                        // means the axis line itself, and an unmatched value leaves the previous
                        // mode in place.
                        baseRecord = new ChartAxisLineFormatRecord(record);

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            if (((ChartAxisLineFormatRecord)baseRecord).Format == XLChartAxisLineFormat.MajorGridline)
                                lineFormatMode = XLChartLineFormatModes.MajorGridlines;
                            else if (((ChartAxisLineFormatRecord)baseRecord).Format == XLChartAxisLineFormat.MinorGridline)
                                lineFormatMode = XLChartLineFormatModes.MinorGridlines;
                            else if (((ChartAxisLineFormatRecord)baseRecord).Format == 0)
                                lineFormatMode = XLChartLineFormatModes.AxisLine;
                            else if (((ChartAxisLineFormatRecord)baseRecord).Format == XLChartAxisLineFormat.WallOrFloor)
                                lineFormatMode = XLChartLineFormatModes.WallOrFloor;
                        }

                        break;
                    case BiffRecordCodes.Chart_AxisParent:
                        // Starts a new axis parent, which becomes the target for chart types,
                        // axes, drop bars and plot-frame formats until the next AxisParent.
                        baseRecord = new ChartAxisParentRecord(record);
                        modeAreas.Add(XLChartSettingModes.AxisParent);
                        chartType = new XLChartAxisParent();

                        chartType.AxisIndex = ((ChartAxisParentRecord)baseRecord).AxisIndex;
                        // Record coordinates are on a 0 to 4000 scale of the chart size. With
                        // YLength 2000 and a chart 400 high, Height = 2000 / 4000 * 400 = 200. The
                        // scaling uses chart.ChartLocation as set by an earlier Chart record.
                        chartType.Position.Height = (int)(((ChartAxisParentRecord)baseRecord).YLength / (float)4000 * chart.ChartLocation.Height);
                        chartType.Position.Y = (int)(((ChartAxisParentRecord)baseRecord).Y / (float)4000 * chart.ChartLocation.Height);
                        chartType.Position.Width = (int)(((ChartAxisParentRecord)baseRecord).XLength / (float)4000 * chart.ChartLocation.Width);
                        chartType.Position.X = (int)(((ChartAxisParentRecord)baseRecord).X / (float)4000 * chart.ChartLocation.Width);

                        chart.AxisParents.Add(chartType);

                        break;
                    case BiffRecordCodes.Chart_Bar:
                        // Bar chart type with gap, overlap, direction and stacking flags, stamped
                        // with the current z order and added to the current axis parent.
                        baseRecord = new ChartBarRecord(record);
                        var bar = new XLChartTypeBar();

                        bar.Gap = ((ChartBarRecord)baseRecord).Gap;
                        bar.HasShadows = ((ChartBarRecord)baseRecord).HasShadow;
                        bar.IsHorizontal = ((ChartBarRecord)baseRecord).IsHorizontal;
                        bar.IsShowPercentage = ((ChartBarRecord)baseRecord).IsShowPercentage;
                        bar.IsStacked = ((ChartBarRecord)baseRecord).IsStacked;
                        bar.Overlap = ((ChartBarRecord)baseRecord).Overlap;
                        bar.ZOrder = zOrder;

                        chartType.ChartTypes.Add(bar);

                        break;
                    case BiffRecordCodes.Chart_End:
                        // Closes a block: steps the depth back before this record is stamped and
                        // pops the innermost context. An End that arrives with an empty stack
                        // leaves the stack alone but still lowers the depth.
                        baseRecord = new BiffUnsupportedRecord(record);

                        currentDepth -= 3;

                        if (modeAreas.Count > 0)
                        {
                            modeAreas.RemoveAt(modeAreas.Count - 1);
                        }

                        break;
                    case BiffRecordCodes.Chart_Begin:
                        // Opens a block. The depth increase is deferred through hasChildren until
                        // after this record is stored, so the Begin record keeps its parent's
                        // depth.
                        baseRecord = new BiffUnsupportedRecord(record);
                        iniSubDepth = 3;
                        hasChildren = true;

                        break;
                    // The records in this group are parsed and stored but change nothing in the
                    // chart model.
                    case BiffRecordCodes.Chart_BoPPoP:
                        baseRecord = new ChartBoPPoPRecord(record);
                        break;
                    case BiffRecordCodes.Chart_BoPPoPCustom:
                        baseRecord = new ChartBoPPoPCustomRecord(record);
                        break;
                    case BiffRecordCodes.Chart_CatSerRange:
                        // Category axis scaling. Inside an axis it replaces the axis' category
                        // format with a new one.
                        baseRecord = new ChartCatSerRangeRecord(record);

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            axisFormat.CategoryFormat = new XLChartAxisCategory();
                            axisFormat.CategoryFormat.CategoryCross = ((ChartCatSerRangeRecord)baseRecord).CategoryCross;
                            axisFormat.CategoryFormat.IsBetween = ((ChartCatSerRangeRecord)baseRecord).IsCrossBetween;
                            axisFormat.CategoryFormat.IsMaxCross = ((ChartCatSerRangeRecord)baseRecord).IsCrossMax;
                            axisFormat.CategoryFormat.IsReverse = ((ChartCatSerRangeRecord)baseRecord).IsReverse;
                            axisFormat.CategoryFormat.LabelFrequency = ((ChartCatSerRangeRecord)baseRecord).LabelFrequency;
                            axisFormat.CategoryFormat.TickFrequency = ((ChartCatSerRangeRecord)baseRecord).TickFrequency;
                        }

                        break;
                    case BiffRecordCodes.Chart_Chart:
                        // Sets the chart's drawing size, which every later position for axis
                        // parents, the legend and text is scaled against.
                        baseRecord = new ChartRecord(record);

                        chart.ChartLocation.Height = (int)(((ChartRecord)baseRecord).Height * ChartSizeScale);
                        chart.ChartLocation.Width = (int)(((ChartRecord)baseRecord).Width * ChartSizeScale);

                        break;
                    case BiffRecordCodes.Chart_ChartFormat:
                        // Pushes ChartFormat and updates zOrder, which every chart type record in
                        // this block copies.
                        baseRecord = new ChartFormatRecord(record);

                        modeAreas.Add(XLChartSettingModes.ChartFormat);
                        zOrder = ((ChartFormatRecord)baseRecord).ZOrder;

                        break;
                    case BiffRecordCodes.Chart_ChartLine:
                        // Marks the chart as a stock chart and keeps the line kind from the
                        // record.
                        baseRecord = new ChartChartLineRecord(record);

                        chart.IsStockChart = true;
                        chart.StockChartType = ((ChartChartLineRecord)baseRecord).Lines;

                        break;
                    case BiffRecordCodes.Chart_Dat:
                        baseRecord = new ChartDATRecord(record);
                        break;
                    case BiffRecordCodes.Chart_DataFormat:
                        // Pushes DataFormat. When a series exists, a new data format is appended
                        // to it. That data format becomes the target of the format records in this
                        // block when the parent context is Series.
                        baseRecord = new ChartDataFormatRecord(record);

                        modeAreas.Add(XLChartSettingModes.DataFormat);

                        if (series != null)
                        {
                            var dataFormat = new XLChartSeriesDataFormat();

                            dataFormat.PointNumber = ((ChartDataFormatRecord)baseRecord).PointNumber;
                            dataFormat.SeriesIndex = ((ChartDataFormatRecord)baseRecord).SeriesIndex;
                            dataFormat.SeriesNumber = ((ChartDataFormatRecord)baseRecord).SeriesNumber;

                            series.DataFormats.Add(dataFormat);
                        }

                        break;
                    case BiffRecordCodes.Chart_DefaultText:
                        // Only the All mode arms isDefaultText; other modes leave the flag as it
                        // was.
                        baseRecord = new ChartDefaultTextRecord(record);

                        if (((ChartDefaultTextRecord)baseRecord).Mode == XLChartDefaultTextModes.All)
                            isDefaultText = true;

                        break;
                    case BiffRecordCodes.Chart_DropBar:
                        // The drop bar is appended to the current axis parent. With DropBar
                        // pushed, it receives the LineFormat and AreaFormat records that follow.
                        baseRecord = new ChartDropBarRecord(record);
                        var dropBar = new XLChartDropBar();

                        dropBar.Gap = ((ChartDropBarRecord)baseRecord).Gap;

                        modeAreas.Add(XLChartSettingModes.DropBar);

                        chartType.DropBars.Add(dropBar);
                        break;
                    case BiffRecordCodes.Chart_FBI:
                        baseRecord = new ChartFBIRecord(record);
                        break;
                    case BiffRecordCodes.Chart_FontX:
                        // The font index goes to the current text when Text is innermost, or to
                        // the current axis when Axis is innermost; in any other context it is
                        // dropped.
                        baseRecord = new ChartFontXRecord(record);

                        if (text != null && modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Text)
                        {
                            text.FontIndex = ((ChartFontXRecord)baseRecord).Index;
                        }

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            axisFormat.FontIndex = ((ChartFontXRecord)baseRecord).Index;
                        }
                        break;
                    case BiffRecordCodes.Chart_Frame:
                        // Only pushes Frame. The AreaFormat and LineFormat records in the block
                        // use the context beneath it to choose which frame they style.
                        baseRecord = new ChartFrameRecord(record);
                        modeAreas.Add(XLChartSettingModes.Frame);

                        break;
                    case BiffRecordCodes.Chart_IFMT:
                        baseRecord = new ChartIFMTRecord(record);
                        break;
                    case BiffRecordCodes.Chart_Legend:
                        // Makes the legend visible and places it with the same 0 to 4000 scaling
                        // as other positions, plus ChartPadding on X and Y. X 2000 on a chart 400
                        // wide gives 2000 / 4000 * 400 + 5 = 205.
                        baseRecord = new ChartLegendRecord(record);

                        chart.Legend.IsVisible = true;
                        chart.Legend.Position.Width = (int)(((ChartLegendRecord)baseRecord).Width / (float)4000 * chart.ChartLocation.Width);
                        chart.Legend.Position.Height = (int)(((ChartLegendRecord)baseRecord).Height / (float)4000 * chart.ChartLocation.Height);
                        chart.Legend.Position.X = (int)(((ChartLegendRecord)baseRecord).X / (float)4000 * chart.ChartLocation.Width) + ChartPadding;
                        chart.Legend.Position.Y = (int)(((ChartLegendRecord)baseRecord).Y / (float)4000 * chart.ChartLocation.Height) + ChartPadding;
                        modeAreas.Add(XLChartSettingModes.Legend);

                        break;
                    case BiffRecordCodes.Chart_LegendXN:
                        // Pushes LegendException and gives the current series a new legend
                        // exception, whose text format a following Text record fills. A prior
                        // Series record is needed, since series starts null.
                        baseRecord = new ChartLegendXNRecord(record);
                        modeAreas.Add(XLChartSettingModes.LegendException);

                        series.LegendException = new XLChartLegendException();

                        break;
                    case BiffRecordCodes.Chart_Line:
                        // Line chart type with shadow, percentage and stacking flags, added to the
                        // current axis parent with the current z order.
                        baseRecord = new ChartLineRecord(record);
                        var line = new XLChartTypeLine();

                        line.HasShadows = ((ChartLineRecord)baseRecord).HasShadow;
                        line.IsShowPercentage = ((ChartLineRecord)baseRecord).IsPercentages;
                        line.IsStacked = ((ChartLineRecord)baseRecord).IsStacked;
                        line.ZOrder = zOrder;

                        chartType.ChartTypes.Add(line);
                        break;
                    case BiffRecordCodes.Chart_LineFormat:
                        // Line style whose target follows the same context rules as AreaFormat,
                        // plus axis lines chosen through lineFormatMode. Unlike most branches, it
                        // checks that the stack is not empty first.
                        baseRecord = new ChartLineFormatRecord(record, this._fileReader.Workbook.Settings.IsBiff8);

                        XLChartLineFormat lineFormat = null;

                        if (modeAreas.Count > 0)
                        {
                            if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Frame)
                            {
                                if (modeAreas.Count == 1)
                                {
                                    lineFormat = chart.FrameFormat.LineFormat;
                                }
                                else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.AxisParent)
                                {
                                    lineFormat = chartType.FrameFormat.LineFormat;
                                }
                                else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Legend)
                                {
                                    lineFormat = chart.Legend.FrameFormat.LineFormat;
                                }
                            }
                            else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DataFormat)
                            {
                                if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Series)
                                {
                                    if (series.DataFormats[series.DataFormats.Count - 1].LineFormat == null)
                                    {
                                        series.DataFormats[series.DataFormats.Count - 1].LineFormat = new XLChartLineFormat();
                                    }

                                    lineFormat = series.DataFormats[series.DataFormats.Count - 1].LineFormat;
                                }
                                else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.ChartFormat)
                                {
                                    if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat == null)
                                    {
                                        chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat = new XLChartSeriesDataFormat();
                                    }

                                    if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.LineFormat == null)
                                    {
                                        chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.LineFormat = new XLChartLineFormat();
                                    }

                                    lineFormat = chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.LineFormat;
                                }
                            }
                            else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                            {
                                // Each LineFormat in an axis creates a fresh line format for the
                                // kind picked by the last AxisLineFormat. While the mode is still
                                // Nothing, no target is chosen.
                                if (lineFormatMode == XLChartLineFormatModes.MajorGridlines)
                                {
                                    axisFormat.MajorGridlineFormat = new XLChartLineFormat();
                                    lineFormat = axisFormat.MajorGridlineFormat;
                                }
                                else if (lineFormatMode == XLChartLineFormatModes.MinorGridlines)
                                {
                                    axisFormat.MinorGridlineFormat = new XLChartLineFormat();
                                    lineFormat = axisFormat.MinorGridlineFormat;
                                }
                                else if (lineFormatMode == XLChartLineFormatModes.AxisLine)
                                {
                                    axisFormat.AxisLineFormat = new XLChartLineFormat();
                                    lineFormat = axisFormat.AxisLineFormat;
                                }
                                else if (lineFormatMode == XLChartLineFormatModes.WallOrFloor)
                                {
                                    axisFormat.WallFloorLineFormat = new XLChartLineFormat();
                                    lineFormat = axisFormat.WallFloorLineFormat;
                                }
                            }
                            else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DropBar)
                            {
                                // A drop bar line format is used as the drop bar holds it rather
                                // than created.
                                lineFormat = chartType.DropBars[chartType.DropBars.Count - 1].LineFormat;
                            }
                        }

                        if (lineFormat != null)
                        {
                            lineFormat.Color = ((ChartLineFormatRecord)baseRecord).Colour;
                            lineFormat.IsDrawTick = ((ChartLineFormatRecord)baseRecord).DrawTick;
                            lineFormat.Pattern = ((ChartLineFormatRecord)baseRecord).Pattern;
                            lineFormat.Weight = ((ChartLineFormatRecord)baseRecord).Weight;
                        }
                        else
                        {
                            Console.WriteLine("Found Null Line Format");
                        }

                        lineFormat = null;

                        break;
                    case BiffRecordCodes.Chart_MarkerFormat:
                        // Marker style, applied only inside a data format under a series or
                        // ChartFormat, creating the marker and the data format on demand as
                        // AreaFormat does.
                        baseRecord = new ChartMarkerFormatRecord(record, this._fileReader.Workbook.Settings.IsBiff8);

                        XLChartMarkerFormat markerFormat = null;

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DataFormat)
                        {
                            if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Series)
                            {
                                if (series.DataFormats[series.DataFormats.Count - 1].MarkerFormat == null)
                                {
                                    series.DataFormats[series.DataFormats.Count - 1].MarkerFormat = new XLChartMarkerFormat();
                                }

                                markerFormat = series.DataFormats[series.DataFormats.Count - 1].MarkerFormat;
                            }
                            else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.ChartFormat)
                            {
                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat = new XLChartSeriesDataFormat();
                                }

                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.MarkerFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.MarkerFormat = new XLChartMarkerFormat();
                                }

                                markerFormat = chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.MarkerFormat;
                            }
                        }

                        if (markerFormat != null)
                        {
                            markerFormat.Background = ((ChartMarkerFormatRecord)baseRecord).BackgroundColour;
                            markerFormat.Foreground = ((ChartMarkerFormatRecord)baseRecord).ForegroundColour;
                            markerFormat.ForegroundIndex = ((ChartMarkerFormatRecord)baseRecord).ForegroundColourIndex;
                            markerFormat.BackgroundIndex = ((ChartMarkerFormatRecord) baseRecord).BackgroundColourIndex;
                            markerFormat.IsBackgroundNone = ((ChartMarkerFormatRecord)baseRecord).IsBackgroundNone;
                            markerFormat.IsForegroundNone = ((ChartMarkerFormatRecord)baseRecord).IsForegroundNone;
                            markerFormat.LineSize = ((ChartMarkerFormatRecord)baseRecord).LineSize;
                            markerFormat.MarkerType = ((ChartMarkerFormatRecord)baseRecord).Type;
                            markerFormat.IsAutoMarker = ((ChartMarkerFormatRecord)baseRecord).IsAuto;
                        }
                        else
                        {
                            Console.WriteLine("Found Null Marker Format");
                        }

                        break;
                    case BiffRecordCodes.Chart_ObjectLink:
                        // The link type applies only to a text item that is the innermost context.
                        baseRecord = new ChartObjectLinkRecord(record);

                        if (text != null && modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Text)
                        {
                            text.LinkType = ((ChartObjectLinkRecord)baseRecord).LinkType;
                        }

                        break;
                    case BiffRecordCodes.Chart_PicF:
                        baseRecord = new ChartPicFRecord(record);
                        break;
                    case BiffRecordCodes.Chart_Pie:
                        // Pie chart type, parsed with the BIFF8 flag and given the current z order
                        // before joining the current axis parent.
                        baseRecord = new ChartPieRecord(record, this._fileReader.Workbook.Settings.IsBiff8);
                        var pie = new XLChartTypePie();

                        pie.AngleStart = ((ChartPieRecord)baseRecord).AngleStart;
                        pie.DonutSize = ((ChartPieRecord)baseRecord).DonutSize;
                        pie.HasShadow = ((ChartPieRecord)baseRecord).HasShadow;
                        pie.ShowLeaderLines = ((ChartPieRecord)baseRecord).ShowLeaderLines;
                        pie.ZOrder = zOrder;

                        chartType.ChartTypes.Add(pie);

                        break;
                    case BiffRecordCodes.Chart_PieFormat:
                        // Slice distance, routed like MarkerFormat through the data format of the
                        // series or of the newest chart type.
                        baseRecord = new ChartPieFormatRecord(record);

                        XLChartPieFormat pieFormat = null;

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DataFormat)
                        {
                            if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Series)
                            {
                                if (series.DataFormats[series.DataFormats.Count - 1].PieFormat == null)
                                {
                                    series.DataFormats[series.DataFormats.Count - 1].PieFormat = new XLChartPieFormat();
                                }

                                pieFormat = series.DataFormats[series.DataFormats.Count - 1].PieFormat;
                            }
                            else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.ChartFormat)
                            {
                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat = new XLChartSeriesDataFormat();
                                }

                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.PieFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.PieFormat = new XLChartPieFormat();
                                }

                                pieFormat = chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.PieFormat;
                            }
                        }

                        if (pieFormat != null)
                        {
                            pieFormat.Distance = ((ChartPieFormatRecord)baseRecord).Distance;
                        }
                        else
                        {
                            Console.WriteLine("Found Null Pie Format");
                        }
                        break;
                    case BiffRecordCodes.Chart_PlotArea:
                        // Plot area, position and plot growth records are parsed and stored
                        // without changing the chart.
                        baseRecord = new ChartPlotAreaRecord(record);

                        break;
                    case BiffRecordCodes.Chart_POS:
                        baseRecord = new ChartPOSRecord(record);

                        break;
                    case BiffRecordCodes.Chart_PlotGrowth:
                        baseRecord = new ChartPlotGrowthRecord(record);

                        break;
                    case BiffRecordCodes.Chart_Radar:
                        // Radar chart type with label and shadow flags.
                        baseRecord = new ChartRadarRecord(record);
                        var radar = new XLChartTypeRadar();

                        radar.HasLabels = ((ChartRadarRecord)baseRecord).HasLabels;
                        radar.HasShadows = ((ChartRadarRecord)baseRecord).HasShadows;
                        radar.ZOrder = zOrder;

                        chartType.ChartTypes.Add(radar);

                        break;
                    case BiffRecordCodes.Chart_RadarArea:
                        // Filled radar charts share the radar chart type class. This record
                        // carries no shadow flag, so HasShadows is set false.
                        baseRecord = new ChartRadarAreaRecord(record);
                        var radarArea = new XLChartTypeRadar();

                        radarArea.HasLabels = ((ChartRadarAreaRecord)baseRecord).HasLabels;
                        radarArea.HasShadows = false;
                        radarArea.ZOrder = zOrder;

                        chartType.ChartTypes.Add(radarArea);

                        break;
                    case BiffRecordCodes.Chart_SBaseRef:
                        // Parsed and stored only.
                        baseRecord = new ChartSBaseRef(record);

                        break;
                    case BiffRecordCodes.Chart_Scatter:
                        // Scatter chart type. A bubble scatter also marks the whole chart as a
                        // bubble chart, and later non-bubble scatter records do not clear that
                        // flag.
                        baseRecord = new ChartScatterRecord(record);
                        var scatter = new XLChartTypeScatter();

                        scatter.BubbleSizeRatio = ((ChartScatterRecord)baseRecord).BubbleSizeRatio;
                        scatter.HasShadows = ((ChartScatterRecord)baseRecord).HasShadow;
                        scatter.IsBubbles = ((ChartScatterRecord)baseRecord).IsBubbles;
                        scatter.ShowNegativeBubbles = ((ChartScatterRecord)baseRecord).ShowNegativeBubbles;
                        scatter.ZOrder = zOrder;

                        chartType.ChartTypes.Add(scatter);

                        if (scatter.IsBubbles)
                        {
                            chart.IsBubbleChart = true;
                        }
                        break;
                    case BiffRecordCodes.Chart_SerAuxErrBar:
                        // Error bar and trend line records are parsed and stored only.
                        baseRecord = new ChartSerAuxErrBarRecord(record);

                        break;
                    case BiffRecordCodes.Chart_SerAuxTrend:
                        baseRecord = new ChartSerAuxTrendRecord(record);

                        break;
                    case BiffRecordCodes.Chart_SerFmt:
                        // Series flags such as smoothing, shadow and 3D bubbles, routed like
                        // MarkerFormat.
                        baseRecord = new ChartSerFmtRecord(record);

                        XLChartSeriesFormat seriesFormat = null;

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.DataFormat)
                        {
                            if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.Series)
                            {
                                if (series.DataFormats[series.DataFormats.Count - 1].SeriesFormat == null)
                                {
                                    series.DataFormats[series.DataFormats.Count - 1].SeriesFormat = new XLChartSeriesFormat();
                                }

                                seriesFormat = series.DataFormats[series.DataFormats.Count - 1].SeriesFormat;
                            }
                            else if (modeAreas[modeAreas.Count - 2] == XLChartSettingModes.ChartFormat)
                            {
                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat = new XLChartSeriesDataFormat();
                                }

                                if (chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.SeriesFormat == null)
                                {
                                    chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.SeriesFormat = new XLChartSeriesFormat();
                                }
                                seriesFormat = chartType.ChartTypes[chartType.ChartTypes.Count - 1].DataFormat.SeriesFormat;
                            }
                        }

                        if (seriesFormat != null)
                        {
                            seriesFormat.HasShadow = ((ChartSerFmtRecord)baseRecord).HasShadow;
                            seriesFormat.Is3DBubbles = ((ChartSerFmtRecord)baseRecord).Is3DBubbles;
                            seriesFormat.IsSmoothedLine = ((ChartSerFmtRecord)baseRecord).IsSmoothedLine;
                        }
                        else
                        {
                            Console.WriteLine("Found Null Series Format");
                        }

                        break;
                    case BiffRecordCodes.Chart_Series:
                        // Starts a new series and appends it to chart.SeriesData in file order. It
                        // becomes the target of AI, SeriesText, SerToCrt, DataFormat and LegendXN
                        // records until the next Series.
                        baseRecord = new ChartSeriesRecord(record, this._fileReader.Workbook.Settings.IsBiff8);
                        modeAreas.Add(XLChartSettingModes.Series);

                        series = new XLChartSeries();
                        chart.SeriesData.Add(series);

                        break;
                    case BiffRecordCodes.Chart_SeriesList:
                        // Parsed and stored only.
                        baseRecord = new ChartSeriesListRecord(record);

                        break;
                    case BiffRecordCodes.Chart_SeriesText:
                        // Inside a series, the string becomes the series title; inside a text
                        // block, it becomes that text's content. In any other context it is
                        // dropped.
                        baseRecord = new ChartSeriesTextRecord(record);

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Series)
                        {
                            series.Title = ((ChartSeriesTextRecord)baseRecord).Value;
                        }
                        else if (text != null && modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Text)
                        {
                            text.Text = ((ChartSeriesTextRecord)baseRecord).Value;
                        }

                        break;
                    case BiffRecordCodes.Chart_SerParent:
                        baseRecord = new ChartSerParentRecord(record);

                        break;
                    case BiffRecordCodes.Chart_SerToCrt:
                        // Links the current series to a chart type by index; it needs a prior
                        // Series record.
                        baseRecord = new ChartSerToCrtRecord(record);

                        series.ChartTypeIndex = ((ChartSerToCrtRecord)baseRecord).Index;

                        break;
                    case BiffRecordCodes.Chart_ShtProps:
                        baseRecord = new ChartShtPropsRecord(record);

                        break;
                    case BiffRecordCodes.Chart_SIIndex:
                        // Each index is appended, so the list keeps file order and may hold
                        // repeats.
                        baseRecord = new ChartSIIndexRecord(record);

                        chart.SeriesIndexes.Add(((ChartSIIndexRecord)baseRecord).Index);

                        break;
                    case BiffRecordCodes.Chart_Surface:
                        // Surface chart type with fill and shading flags, stamped with the current
                        // z order.
                        baseRecord = new ChartSurfaceRecord(record);
                        var surface = new XLChartTypeSurface();

                        surface.Is3DPhongShade = ((ChartSurfaceRecord)baseRecord).Is3DPhongShade;
                        surface.IsFillSurface = ((ChartSurfaceRecord)baseRecord).IsFillSurface;
                        surface.ZOrder = zOrder;

                        chartType.ChartTypes.Add(surface);

                        break;
                    case BiffRecordCodes.Chart_Text:
                        // Chooses which text item this block describes before pushing Text: the
                        // default text if DefaultText armed the flag, the chart title at top
                        // level, a new annotation under an axis parent, or the series
                        // legend-exception text. In any other context text stays null, so the
                        // FontX, ObjectLink and SeriesText records in the block are dropped.
                        baseRecord = new ChartTextRecord(record, this._fileReader.Workbook.Settings.IsBiff8);
                        text = null;

                        if (isDefaultText)
                        {
                            text = chart.DefaultText;
                        }
                        else
                        {
                            if (modeAreas.Count == 0)
                            {
                                // Only a Text block opened with no context around it becomes the
                                // chart title.
                                text = chart.ChartTitle;
                            }
                            else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.AxisParent)
                            {
                                text = new XLChartText();
                                // Each Text block directly under an axis parent becomes a separate
                                // annotation, kept in file order.
                                chart.Annotations.Add(text);
                            }
                            else if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.LegendException)
                            {
                                text = series.LegendException.TextFormat;
                            }
                        }

                        modeAreas.Add(XLChartSettingModes.Text);
                        // The default-text flag covers only this one Text block.
                        isDefaultText = false;

                        if (text != null)
                        {
                            text.Color = ((ChartTextRecord)baseRecord).Colour;
                            text.Rotation = ((ChartTextRecord)baseRecord).TextRotation;
                            // Positions use the 0 to 4000 scale plus ChartPadding, as for the
                            // legend.
                            text.Position.Width = (int)(((ChartTextRecord)baseRecord).Width / (float)4000 * chart.ChartLocation.Width);
                            text.Position.Height = (int)(((ChartTextRecord)baseRecord).Height / (float)4000 * chart.ChartLocation.Height);
                            text.Position.X = (int)(((ChartTextRecord)baseRecord).X / (float)4000 * chart.ChartLocation.Width) + ChartPadding;
                            text.Position.Y = (int)(((ChartTextRecord)baseRecord).Y / (float)4000 * chart.ChartLocation.Height) + ChartPadding;
                            text.IsGenerated = ((ChartTextRecord)baseRecord).IsGenerated;
                        }

                        break;
                    case BiffRecordCodes.Chart_Tick:
                        // Tick marks and label rotation for the current axis; each record replaces
                        // the earlier tick settings.
                        baseRecord = new ChartTickRecord(record, this._fileReader.Workbook.Settings.IsBiff8);

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            axisFormat.TickFormat = new XLChartTickFormat();
                            axisFormat.TickFormat.Color = ((ChartTickRecord)baseRecord).Colour;
                            axisFormat.TickFormat.MajorTickType = ((ChartTickRecord)baseRecord).MajorTickType;
                            axisFormat.TickFormat.MinorTickType = ((ChartTickRecord)baseRecord).MinorTickType;
                            axisFormat.TickFormat.TextRotation = ((ChartTickRecord)baseRecord).TextRotation;
                            axisFormat.TickFormat.TickPosition = ((ChartTickRecord)baseRecord).TickPosition;
                            axisFormat.TickFormat.IsAutoRotation = ((ChartTickRecord)baseRecord).IsAutoRotation;
                        }

                        break;
                    case BiffRecordCodes.Chart_ValueRange:
                        // Value axis scale (minimum, maximum, increments, crossing, reversal and
                        // log scale), stored on the current axis as a new object.
                        baseRecord = new ChartValueRangeRecord(record);

                        if (modeAreas[modeAreas.Count - 1] == XLChartSettingModes.Axis)
                        {
                            axisFormat.ValueFormat = new XLChartAxisValue();
                            axisFormat.ValueFormat.Cross = ((ChartValueRangeRecord) baseRecord).Cross;
                            axisFormat.ValueFormat.IsAutoCross = ((ChartValueRangeRecord) baseRecord).IsAutoCross;
                            axisFormat.ValueFormat.IsAutoMajor = ((ChartValueRangeRecord) baseRecord).IsAutoMajor;
                            axisFormat.ValueFormat.IsAutoMax = ((ChartValueRangeRecord) baseRecord).IsAutoMax;
                            axisFormat.ValueFormat.IsAutoMin = ((ChartValueRangeRecord) baseRecord).IsAutoMin;
                            axisFormat.ValueFormat.IsAutoMinor = ((ChartValueRangeRecord) baseRecord).IsAutoMinor;
                            axisFormat.ValueFormat.IsLogScale = ((ChartValueRangeRecord) baseRecord).IsLogScale;
                            axisFormat.ValueFormat.IsMaxCross = ((ChartValueRangeRecord) baseRecord).IsMaxCross;
                            axisFormat.ValueFormat.IsReverse = ((ChartValueRangeRecord) baseRecord).IsReverse;
                            axisFormat.ValueFormat.MajorInc = ((ChartValueRangeRecord) baseRecord).MajorInc;
                            axisFormat.ValueFormat.Max = ((ChartValueRangeRecord) baseRecord).Max;
                            axisFormat.ValueFormat.Min = ((ChartValueRangeRecord) baseRecord).Min;
                            axisFormat.ValueFormat.MinorInc = ((ChartValueRangeRecord)baseRecord).MinorInc;
                        }
                        break;
                    case BiffRecordCodes.Number:
                        // Number cell records are wrapped so they are stored, but the chart takes
                        // nothing from their values.
                        baseRecord = new BiffNumberCellRecord(record);
                        break;
                    default:
                        // Any other code is kept as an unsupported record, so the workbook reader
                        // still receives every record in order.
                        baseRecord = new BiffUnsupportedRecord(record);
                        break;
                }

                // Stamped before any depth increase from a Begin record in this same pass.
                baseRecord.ChartDepth = currentDepth;

                // Every record, whether handled above or not, is passed back to the workbook
                // reader.
                this._fileReader.AddRecord(baseRecord);

                // Applies the Begin increase now, so only the records after the Begin sit deeper.
                if (hasChildren)
                {
                    currentDepth += iniSubDepth;
                    hasChildren = false;
                }
            }
        }

        /// <summary>
        /// Turns a sheet reference into XLChartSeriesValue entries appended to the series list
        /// chosen by linkMode: BubbleRadius, Values or Categories. Any other link mode adds
        /// nothing. Each entry stores the worksheet index from SheetMappings, a row and a column.
        /// Formula types not matched below add nothing.
        /// </summary>
        private static void SetSeriesData(XLWorkbook workbook, XLChartSeries series, FormulaBase formula, XLChartAILinkModes linkMode)
        {
            switch (formula.Type)
            {
                // Area references walk the rectangle row by row, inclusive at both ends, skipping
                // hidden rows and hidden columns. For rows 1 to 3 in column 2, with row 2 hidden,
                // the entries are (1,2) and then (3,2).
                case XLFormulas.Area3D1:
                    {
                        var f = (FormulaArea3D)formula;

                        for (var j = f.FirstRow; j <= f.LastRow; j++)
                        {
                            // f.Sheet is translated through SheetMappings to the workbook's
                            // worksheet index before the row and column visibility is checked.
                            if (!workbook.WorkSheets[workbook.WorkSheets.SheetMappings[f.Sheet]].Rows[j].IsHidden)
                            {
                                for (var k = f.FirstColumn; k <= f.LastColumn; k++)
                                {
                                    if (!workbook.WorkSheets[workbook.WorkSheets.SheetMappings[f.Sheet]].Columns[k].IsHidden)
                                    {
                                        switch (linkMode)
                                        {
                                            case XLChartAILinkModes.BubbleRadius:
                                                series.BubbleRadius.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], j, k));
                                                break;
                                            case XLChartAILinkModes.Values:
                                                series.Values.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], j, k));
                                                break;
                                            case XLChartAILinkModes.Categories:
                                                series.Categories.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], j, k));
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    break;
                // Handled the same way as Area3D1.
                case XLFormulas.Area3D2:
                    {
                        var f = (FormulaArea3D)formula;

                        for (var j = f.FirstRow; j <= f.LastRow; j++)
                        {
                            if (!workbook.WorkSheets[workbook.WorkSheets.SheetMappings[f.Sheet]].Rows[j].IsHidden)
                            {
                                for (var k = f.FirstColumn; k <= f.LastColumn; k++)
                                {
                                    if (!workbook.WorkSheets[workbook.WorkSheets.SheetMappings[f.Sheet]].Columns[k].IsHidden)
                                    {
                                        switch (linkMode)
                                        {
                                            case XLChartAILinkModes.BubbleRadius:
                                                series.BubbleRadius.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], j, k));
                                                break;
                                            case XLChartAILinkModes.Values:
                                                series.Values.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], j, k));
                                                break;
                                            case XLChartAILinkModes.Categories:
                                                series.Categories.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], j, k));
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    break;
                // A single-cell reference adds one entry, without the hidden row and column checks
                // used for areas.
                case XLFormulas.Ref3D1:
                    {
                        var f = (FormulaRef3D)formula;

                        switch (linkMode)
                        {
                            case XLChartAILinkModes.BubbleRadius:
                                series.BubbleRadius.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                            case XLChartAILinkModes.Values:
                                series.Values.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                            case XLChartAILinkModes.Categories:
                                series.Categories.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                        }
                    }
                    break;
                // Handled the same way as Ref3D1.
                case XLFormulas.Ref3D2:
                    {
                        var f = (FormulaRef3D)formula;

                        switch (linkMode)
                        {
                            case XLChartAILinkModes.BubbleRadius:
                                series.BubbleRadius.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                            case XLChartAILinkModes.Values:
                                series.Values.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                            case XLChartAILinkModes.Categories:
                                series.Categories.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                        }
                    }
                    break;
                case XLFormulas.Ref3D3:
                    {
                        var f = (FormulaRef3D)formula;

                        switch (linkMode)
                        {
                            case XLChartAILinkModes.BubbleRadius:
                                series.BubbleRadius.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                            case XLChartAILinkModes.Values:
                                series.Values.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                            case XLChartAILinkModes.Categories:
                                series.Categories.Add(new XLChartSeriesValue(workbook.WorkSheets.SheetMappings[f.Sheet], f.Row, f.Column));
                                break;
                        }
                    }
                    break;
                // A formula holding several parts is walked in order, and each area or cell part
                // is handled by a recursive call. A series built from two ranges therefore gets
                // the cells of the first range and then those of the second. Other part types are
                // skipped.
                case XLFormulas.MemFunction1:
                case XLFormulas.MemFunction2:
                case XLFormulas.MemFunction3:
                    {
                        var f = (FormulaMemFunction)formula;

                        for (var i = 0; i < f.Count; i++)
                        {
                            switch (f[i].Type)
                            {
                                case XLFormulas.Area3D1:
                                case XLFormulas.Area3D2:
                                    BiffChartSheetReader.SetSeriesData(workbook, series, f[i], linkMode);
                                    break;
                                case XLFormulas.Ref3D1:
                                case XLFormulas.Ref3D2:
                                case XLFormulas.Ref3D3:
                                    BiffChartSheetReader.SetSeriesData(workbook, series, f[i], linkMode);
                                    break;
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>Reads a chart sheet into memory.</summary>
        public static void Read(BiffWorkbookReader fileReader, XLWorksheet worksheet, BiffObjRecord obj)
        {
            // Creates the reader for this one chart and parses it at once; the reader is not kept
            // after this call.
            BiffChartSheetReader sheetReader = new BiffChartSheetReader(fileReader, worksheet, obj);
            sheetReader.LoadWorksheet();
        }
    }
}
