/*
 * Draws extra graphics over a chart: horizontal reference lines with optional labels,
 * double-headed difference arrows between two lines, and a trend arrow with its label. DrawLines
 * reads ClientArea and the bar rectangles passed to SetAllBars, so both should be set before it
 * runs. Each pass copies the bars into _barsWithLabels. FindPosition then searches that list for a
 * horizontal gap where a label fits, inserting a tall pad rectangle under each placed label so
 * later labels avoid it. When no gap is found, labels are stacked from the left using the running
 * _labelPos offset. Label texts come from localized strings, cached per language, or from
 * application and report variables.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using AlnoLix.ObjectModel;
using Torvodex.Common.ObjectModel;
using Torvodex.onVision.Application;
using Torvodex.onVision.Forms.Colors;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.ObjectModel.onVision.Engine;
using Torvodex.onVision.SpreadsheetDialogs.ChartAdditionalGraphics.Model;
using Torvodex.onVision.SpreadsheetDialogs.ChartAdditionalGraphics.ChartDrawingObjects;
using System.Drawing.Drawing2D;


namespace Torvodex.onVision.SpreadsheetDialogs.ChartAdditionalGraphics
{
    class ChartGraphicsVisualization : IDisposable
    {
        #region Fields

        private OVSession _session;
        private IApplicationConnection _appConnection;
        private EngineContextID _engineContext;

        /// <summary>
        /// Language whose texts are held in _labelCache; GetLocalizedText clears the cache when the
        /// current language ID differs from this one.
        /// </summary>
        private Guid _languageID = Guid.Empty;
        /// <summary>
        /// Running x offset for labels that found no gap among the bars. DrawLines resets it to 0,
        /// and each fallback placement grows it by the label width plus 10.
        /// </summary>
        private int _labelPos = 0;
        /// <summary>
        /// Working copy of the bar rectangles for one DrawLines pass. FindPosition removes bars
        /// covered by a placed label's pad and inserts the pad, so the list changes while drawing
        /// and is rebuilt from _allChartBars each pass.
        /// </summary>
        private List<Rectangle> _barsWithLabels = new List<Rectangle>(64);
        private Dictionary<Guid, string> _labelCache = new Dictionary<Guid, string>(32);
        /// <summary>
        /// MeasureTrailingSpaces makes measured widths include trailing blanks, so label boxes fit
        /// the whole text.
        /// </summary>
        private StringFormat _format = new StringFormat(StringFormatFlags.MeasureTrailingSpaces);
        private IColorTable _colorTable;

        private Rectangle _clientArea;
        #endregion

        #region Properties

        /// <summary>
        /// Fetched on first use from the spreadsheet callback of this engine and reused after that.
        /// </summary>
        private IColorTable ColorTable
        {
            get
            {
                if (_colorTable == null)
                {
                    _colorTable = _session.Application.Callbacks.
                        GetSpreadsheetCallback(_engineContext.Engine).GetColorTable(_engineContext);
                }
                return _colorTable;
            }
        }

        /// <summary>
        /// Horizontal span of the reference lines and the frame used for label placement and pad
        /// heights.
        /// </summary>
        public Rectangle ClientArea
        {
            get { return _clientArea; }
            set { _clientArea = value; }
        }

        #endregion

        #region Public methods
        /// <summary>
        /// Keeps the application connection for string and variable lookups, and the engine context
        /// for the color table and report variables.
        /// </summary>
        public ChartGraphicsVisualization(OVSession session, EngineContextID engineContext)
        {
            _session = session;
            _appConnection = session.Connection.Connection;
            _engineContext = engineContext;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private bool _disposed = false;
        private void Dispose(bool disposing)
        {
            if (!_disposed) { }
            _disposed = true;
        }

        /// <summary>
        /// Draws one line per line item at the Y position of the DisplayData entry with the same
        /// index. Entries with a negative Y are skipped.
        /// </summary>
        public void DrawLines(Graphics graphics, AdditionalGraphicsInfo graphicsInfo,
            List<DisplayData> displayDataList)
        {
            if (graphics == null || graphicsInfo == null)
                return;

            // Rebuilt from the full bar list so pads from an earlier pass do not block labels in
            // this one.
            _barsWithLabels.Clear();
            foreach (Rectangle p in _allChartBars)
            {
                _barsWithLabels.Add(new Rectangle(p.Left, p.Top, p.Width, p.Height));
            }

            _labelPos = 0;
            // The count check is part of the loop condition, so nothing is drawn unless
            // displayDataList and LineItems have the same length.
            for (int i = 0; i < graphicsInfo.LineItems.Count && displayDataList.Count == graphicsInfo.LineItems.Count;
                i++)
            {
                int pos = displayDataList[i].YPosition;
                if (pos < 0)
                    continue;
                // Width is given in 96-DPI units and scaled to the surface; width 2 on a 144 DPI
                // surface gives a 3-pixel pen.
                Pen pen = new Pen(ColorTable.GetColor(graphicsInfo.LineItems[i].Color),
                    graphicsInfo.LineItems[i].Width * graphics.DpiY / 96.0f);
                pen.DashStyle = graphicsInfo.LineItems[i].LineType;
                // A category-condition line sitting exactly at Y 0 is not drawn, but its label is
                // still handled below.
                if (graphicsInfo.LineItems[i].Condition != ConditionType.category || pos != 0)
                    graphics.DrawLine(pen, _clientArea.Left, pos, _clientArea.Right, pos);

                if (graphicsInfo.LineItems[i].Label.Enabled)
                {
                    // Difference holds the index of another line item; any value other than -1
                    // draws a difference arrow instead of a plain label.
                    if (graphicsInfo.LineItems[i].Difference != -1)
                    {
                        DrawDifference(graphics, graphicsInfo, i, displayDataList);
                    }
                    else if (graphicsInfo.LineItems[i].Label.TextGuid != Guid.Empty ||
                        graphicsInfo.LineItems[i].Label.VariableGuid != Guid.Empty ||
                        graphicsInfo.LineItems[i].Label.LabelType == LabelType.customValue)
                    {
                        Label label =
                            new Label(graphicsInfo.LineItems[i].Label, ColorTable);
                        // customValue shows the entry's numeric value. Otherwise both guids are
                        // checked in turn, so when both are set the variable text overwrites the
                        // localized text.
                        if (graphicsInfo.LineItems[i].Label.LabelType == LabelType.customValue)
                        {
                            label.Text = displayDataList[i].Value.ToString();
                        }
                        else
                        {
                            if (graphicsInfo.LineItems[i].Label.TextGuid != Guid.Empty)
                                label.Text = GetLocalizedText(graphicsInfo.LineItems[i].Label.TextGuid);
                            if (graphicsInfo.LineItems[i].Label.VariableGuid != Guid.Empty)
                                label.Text = GetVariableText(graphicsInfo.LineItems[i].Label.VariableGuid);
                        }

                        // Measured with a 1000-pixel layout width so the size reflects a single
                        // line of text.
                        SizeF size = graphics.MeasureString(label.Text, label.LabelInfo.Font, 1000, _format);

                        // The search band is the label height centered on the line; for Y 200 and
                        // height 20 it spans 190 to 210.
                        int xPos = FindPosition
                            (size, displayDataList[i].YPosition - (int)size.Height / 2, displayDataList[i].YPosition + (int)size.Height / 2);

                        // Fallback when no gap fits: for width 40 and _labelPos 0 the label goes
                        // at x 45, and _labelPos becomes 50 so the next fallback label lands
                        // further right.
                        if (xPos == -1)
                        {
                            xPos = (int)size.Width + 5 + _labelPos;
                            _labelPos += (int)size.Width + 10;
                        }
                        label.Loacation = new Point(xPos, displayDataList[i].YPosition);
                        // Antialiasing is enabled only for the label and the previous mode
                        // restored, so lines keep the caller's setting.
                        SmoothingMode mode = graphics.SmoothingMode;
                        graphics.SmoothingMode = SmoothingMode.AntiAlias;
                        DrawingObjects.DrawLabel(graphics, label);
                        graphics.SmoothingMode = mode;
                    }
                }
            }
        }

        /// <summary>
        /// Draws a vertical double-headed arrow between this line item and the one at its
        /// Difference index, labelled with the value difference or a localized text. Returns
        /// without drawing if either Y is negative.
        /// </summary>
        private void DrawDifference(Graphics graphics, AdditionalGraphicsInfo graphicsInfo
            , int index, List<DisplayData> displayDataList)
        {
            if (displayDataList[index].YPosition < 0 || displayDataList[graphicsInfo.LineItems[index].Difference].YPosition < 0)
                return;

            int topPos, bottomPos;
            // Orders the two Ys so yPos is their midpoint; Y 100 and 180 give 140.
            if (displayDataList[index].YPosition < displayDataList[graphicsInfo.LineItems[index].Difference].YPosition)
            {
                topPos = displayDataList[index].YPosition;
                bottomPos = displayDataList[graphicsInfo.LineItems[index].Difference].YPosition;
            }
            else
            {
                bottomPos = displayDataList[index].YPosition;
                topPos = displayDataList[graphicsInfo.LineItems[index].Difference].YPosition;
            }

            // This item's value minus the referenced item's, so the sign depends on which item
            // holds the Difference index.
            double value = displayDataList[index].Value - displayDataList[graphicsInfo.LineItems[index].Difference].Value;

            Label label =
                new Label(graphicsInfo.LineItems[index].Label, ColorTable);

            int xPos = 30 + _clientArea.Left;
            int yPos = (bottomPos - topPos) / 2 + topPos;

            if (graphicsInfo.LineItems[index].Label.TextGuid != Guid.Empty)
            {
                label.Text = GetLocalizedText(graphicsInfo.LineItems[index].Label.TextGuid);
            }
            else
            {
                // Up to two decimals with no trailing zeros: 2.5 shows as "2.5", 3.14159 as
                // "3.14".
                label.Text = value.ToString("0.##");
            }

            SizeF textSize = graphics.MeasureString(label.Text,
                label.LabelInfo.Font, 1000, _format);

            // The gap search uses the span between the two lines as its band, not a band around
            // the label.
            xPos = FindPosition(textSize, topPos, bottomPos);

            if (xPos == -1)
            {
                xPos = (int)textSize.Width + 5 + _labelPos;
                _labelPos += (int)textSize.Width + 10;
            }
            label.Loacation = new Point(xPos, yPos);

            // Pen of 8 units at 96 DPI with arrow caps at both ends, drawn at the label's x from
            // one line's Y to the other's.
            Pen pen = new Pen(ColorTable.GetColor(graphicsInfo.LineItems[index].Color), 8.0f * graphics.DpiY / 96.0f);
            pen.EndCap = LineCap.ArrowAnchor;
            pen.StartCap = LineCap.ArrowAnchor;

            graphics.DrawLine(pen, xPos, displayDataList[index].YPosition,
                xPos, displayDataList[graphicsInfo.LineItems[index].Difference].YPosition);


            SmoothingMode mode = graphics.SmoothingMode;
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            DrawingObjects.DrawLabel(graphics, label);
            graphics.SmoothingMode = mode;

        }

        /// <summary>
        /// Draws only when the trend is enabled and the arrow's Angel is a number; value is the
        /// figure shown for the numeric label types.
        /// </summary>
        public void DrawArrow(Graphics graphics, AdditionalGraphicsInfo graphicsInfo, Arrow arrow, double value)
        {
            if (graphics == null || graphicsInfo == null || arrow == null)
                return;

            if (graphicsInfo.Trend.Enabled && !Double.IsNaN(arrow.Angel))
            {
                SmoothingMode mode = graphics.SmoothingMode;
                graphics.SmoothingMode = SmoothingMode.AntiAlias;
                DrawingObjects.DrawArrow(graphics, arrow);

                if (graphicsInfo.Trend.Label.Enabled)
                {
                    Label label =
                        new Label(graphicsInfo.Trend.Label, ColorTable);

                    // The four numeric types all format value with up to two decimals. Types not
                    // listed keep whatever text the Label constructor set.
                    switch (graphicsInfo.Trend.Label.LabelType)
                    {
                        case LabelType.averageIncrease:
                            label.Text = value.ToString("0.##");
                            break;
                        case LabelType.median:
                            label.Text = value.ToString("0.##");
                            break;
                        case LabelType.angularCoefficient:
                            label.Text = value.ToString("0.##");
                            break;
                        case LabelType.angularCoefficientNormalized:
                            label.Text = value.ToString("0.##");
                            break;
                        case LabelType.customString:
                            label.Text = GetLocalizedText(graphicsInfo.Trend.Label.TextGuid);
                            break;
                        case LabelType.variable:
                            label.Text = GetVariableText(graphicsInfo.Trend.Label.VariableGuid);
                            break;
                    }

                    int xPos = 0;
                    // Left places x one label width plus 10 in from the left edge, right the same
                    // from the right edge, and center at the middle. Any other alignment leaves x
                    // at 0; y is always the vertical middle of the client area.
                    switch (graphicsInfo.Trend.LabelAlignment)
                    {
                        case Alignment.center:
                            xPos = _clientArea.Left + _clientArea.Width / 2;
                            break;

                        case Alignment.left:
                            SizeF size = graphics.MeasureString(label.Text, label.LabelInfo.Font, 1000, _format);
                            xPos = _clientArea.Left + (int)size.Width + 10;
                            break;

                        case Alignment.right:
                            SizeF size1 = graphics.MeasureString(label.Text, label.LabelInfo.Font, 1000, _format);
                            xPos = _clientArea.Right - (int)size1.Width - 10;
                            break;
                    }

                    label.Loacation = new Point(xPos, _clientArea.Height / 2 + _clientArea.Top);
                    DrawingObjects.DrawLabel(graphics, label);
                }

                // Restores the caller's smoothing mode after both the arrow and its label.
                graphics.SmoothingMode = mode;
            }
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Returns the localized text for a string ID, or empty when there is no current language
        /// or no such string. Cached entries serve only the language they were read in.
        /// </summary>
        private string GetLocalizedText(Guid idStr)
        {
            ILanguage language = _appConnection.CommonSubSystem.Language;

            if (language == null)
            {
                return String.Empty;
            }

            if (language.ID == _languageID)
            {
                if (_labelCache.ContainsKey(idStr))
                {
                    return _labelCache[idStr];
                }
            }
            else //Language has changed
            {
                _languageID = language.ID;
                _labelCache.Clear();
            }

            IString col = (IString)(_appConnection.CommonSubSystem.Strings[idStr]);

            if (col != null)
            {
                _labelCache.Add(col.ID, col.LocalizedText);
                return col.LocalizedText;
            }

            return String.Empty;
        }

        /// <summary>
        /// Searches application-wide variables first, then the report variables of this engine
        /// context. The first ID match wins; empty when neither has it.
        /// </summary>
        private string GetVariableText(Guid idVar)
        {
            foreach (IVariableBase var in _appConnection.CommonSubSystem.Variables)
            {
                if (idVar == var.ID)
                    return var.Value;
            }
            IReportContext context = _appConnection.ReportCatalog.RealReporting.Engines.FindReportContext(_engineContext);
            if (context != null)
            {
                foreach (IVariableBase var in context.ReportVariables)
                {
                    if (idVar == var.ID)
                        return var.Value;
                }
            }

            return String.Empty;
        }

        #region Private methods

        /// <summary>
        /// Walks _barsWithLabels in list order, looking for a run of bars that stay below the band.
        /// A run starts at the left edge of the first such bar. The label fits once the span to a
        /// later low bar's right edge, or to the left edge of a bar reaching into the band, exceeds
        /// the label width. Example: band bottom 210, label width 40, bars at left 0 top 250 and
        /// left 60 width 30 top 300; the first starts the run, the second's right edge 90 exceeds
        /// 40, and the center x 20 is returned. Returns -1 when no run fits.
        /// </summary>
        private int FindPosition(SizeF label, int top, int bottom)
        {
            bool inLine = false;
            int x = 0;
            int index = 0;
            int i = 0;
            foreach (Rectangle r in _barsWithLabels)
            {
                // A top at or below the band's bottom means the bar does not reach up into the
                // label band.
                if (r.Top >= bottom)
                {
                    if (inLine == false)
                    {
                        inLine = true;
                        x = r.Left;
                        index = i;
                        i++;
                        continue;
                    }
                    else if ((r.Right - x) > label.Width)
                    {
                        // Centers the label vertically in the band; for top 190, bottom 210 and
                        // height 20 it starts at y 190.
                        int yLine = (int)(((bottom - top) / 2 + top) - label.Height / 2);
                        Rectangle rect = new Rectangle(x, yLine, (int)label.Width, (int)label.Height);

                        // The pad runs from the label's top down by the client height minus that
                        // top, marking the area under the label as taken for later searches.
                        Rectangle pad = new Rectangle(x, yLine, (int)label.Width, this._clientArea.Height - yLine);
                        Rectangle rectMatch = Rectangle.Empty;
                        if (index < _barsWithLabels.Count && _barsWithLabels.Count > 0)
                        {
                            int ind = index;
                            bool flag = true;
                            // Removing a covered bar shifts the next one into the same index, so
                            // the loop keeps checking from the run start and stops at the first
                            // bar the pad does not cover.
                            while (flag && _barsWithLabels.Count > 0 && ind < _barsWithLabels.Count)
                            {
                                rectMatch = _barsWithLabels[ind];
                                if (pad.Contains(rectMatch) || pad.Contains(new Point(rectMatch.Left, rectMatch.Top)))
                                {
                                    _barsWithLabels.Remove(rectMatch);
                                }
                                else
                                {
                                    flag = false;
                                }
                            }

                            // The pad goes right after the run's start index, or at the end if
                            // removals left too few items.
                            if (index < _barsWithLabels.Count)
                            {
                                _barsWithLabels.Insert(index + 1, pad);
                            }
                            else
                            {
                                _barsWithLabels.Add(pad);
                            }

                        }
                        else
                        {
                            _barsWithLabels.Add(pad);
                        }

                        return (int)(rect.Left + label.Width / 2);
                    }
                    i++;
                    continue;
                }
                else if (inLine && (r.Left - x) > label.Width)
                {
                    int yLine = (int)(((bottom - top) / 2 + top) - label.Height / 2);
                    Rectangle rect = new Rectangle(x, yLine, (int)label.Width, (int)label.Height);
                    Rectangle pad = new Rectangle(x, yLine, (int)label.Width, this._clientArea.Height - yLine);
                    Rectangle rectMatch = Rectangle.Empty;
                    if (index < _barsWithLabels.Count && _barsWithLabels.Count > 0)
                    {
                        int ind = index;
                        bool flag = true;
                        while (flag && _barsWithLabels.Count > 0 && ind < _barsWithLabels.Count)
                        {
                            rectMatch = _barsWithLabels[ind];
                            if (pad.Contains(rectMatch) || pad.Contains(new Point(rectMatch.Left, rectMatch.Top)))
                            {
                                _barsWithLabels.Remove(rectMatch);
                            }
                            else
                            {
                                flag = false;
                            }
                        }

                        if (index < _barsWithLabels.Count)
                        {
                            _barsWithLabels.Insert(index + 1, pad);
                        }
                        else
                        {
                            _barsWithLabels.Add(pad);
                        }

                    }
                    else
                    {
                        _barsWithLabels.Add(pad);
                    }

                    return (int)(rect.Left + label.Width / 2);
                }

                // A bar reaching into the band with no room before it ends the current run.
                inLine = false;
                x = -1;
                i++;
            }

            return -1;
        }

        /// <summary>
        /// Orders rectangles by left edge only; rectangles with equal left edges compare as 0.
        /// </summary>
        private static int CompareRectangle(Rectangle x, Rectangle y)
        {
            if (x.Left < y.Left)
                return -1;
            else if (x.Left > y.Left)
                return 1;

            return 0;
        }
        #endregion


        /// <summary>
        /// Holds the list passed to SetAllBars by reference; DrawLines only reads it and works on
        /// its own copy in _barsWithLabels.
        /// </summary>
        private List<Rectangle> _allChartBars = new List<Rectangle>(256);
        public void SetAllBars(List<Rectangle> allCartBars)
        {
            _allChartBars = allCartBars;
        }

        #endregion
    }

}
