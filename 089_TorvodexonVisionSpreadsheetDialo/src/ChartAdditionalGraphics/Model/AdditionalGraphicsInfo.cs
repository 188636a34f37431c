using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Torvodex.onVision.SpreadsheetDialogs.ChartAdditionalGraphics.Model
{
    /// <summary>What a label of a reference line or of the trend arrow shows.</summary>
    public enum LabelType
    {
        customValue,
        customString,
        variable,
        averageIncrease,
        median,
        angularCoefficient,
        angularCoefficientNormalized
    }

    /// <summary>Where the trend arrow's label stands across the chart.</summary>
    public enum Alignment
    {
        left,
        center,
        right
    }

    /// <summary>Whether a reference line marks a value or a category of the chart.</summary>
    public enum ConditionType
    {
        value,
        category
    }

    /// <summary>The settings of a label: its text source, font and colour (an index into the engine's colour table).</summary>
    public class LabelInfo
    {
        public LabelInfo()
        {
            Font = SystemFonts.DefaultFont;
        }

        public bool Enabled { get; set; }
        public LabelType LabelType { get; set; }
        /// <summary>The string-table text shown; Guid.Empty for none.</summary>
        public Guid TextGuid { get; set; }
        /// <summary>The variable whose value is shown; Guid.Empty for none.</summary>
        public Guid VariableGuid { get; set; }
        public Font Font { get; set; }
        public int Color { get; set; }
    }

    /// <summary>A reference line drawn across the chart at a value or category.</summary>
    public class LineItem
    {
        public LineItem()
        {
            Width = 1;
            LineType = DashStyle.Solid;
            Difference = -1;
            Label = new LabelInfo();
        }

        public int Color { get; set; }
        public float Width { get; set; }
        public DashStyle LineType { get; set; }
        public ConditionType Condition { get; set; }
        public LabelInfo Label { get; set; }
        /// <summary>Index of the other line whose difference to this one is shown; -1 for a plain label.</summary>
        public int Difference { get; set; }
    }

    /// <summary>The trend arrow of a chart and its label.</summary>
    public class TrendInfo
    {
        public TrendInfo()
        {
            Label = new LabelInfo();
            LabelAlignment = Alignment.center;
        }

        public bool Enabled { get; set; }
        public LabelInfo Label { get; set; }
        public Alignment LabelAlignment { get; set; }
    }

    /// <summary>The additional graphics of a chart: its reference lines and trend arrow.</summary>
    public class AdditionalGraphicsInfo
    {
        private readonly List<LineItem> _lineItems = new List<LineItem>();
        private readonly TrendInfo _trend = new TrendInfo();

        public List<LineItem> LineItems
        {
            get { return _lineItems; }
        }

        public TrendInfo Trend
        {
            get { return _trend; }
        }
    }

    /// <summary>Where a reference line lies on the drawn chart (Y in pixels, negative when off the chart) and its value.</summary>
    public class DisplayData
    {
        public DisplayData(int yPosition, double value)
        {
            YPosition = yPosition;
            Value = value;
        }

        public int YPosition { get; set; }
        public double Value { get; set; }
    }
}
