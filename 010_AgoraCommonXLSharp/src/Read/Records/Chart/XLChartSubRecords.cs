/*
 * Chart enums that name the numeric codes for frame, trend line, error bar, text, legend, pie,
 * axis line and picture settings. Every enum here except XLChartScatterBubbleTypes has no access
 * modifier, so it is internal to the assembly. Each member has an explicit value, so casting a
 * stored integer picks the matching name.
 */
using Agora.Common.XLSharp.Read.Records.Chart;

namespace Agora.Common.XLSharp.Read.Records.Chart {
    /// <summary>
    /// Only 0 and 4 are named, so any other integer cast to this type has no member name.
    /// </summary>
    enum XLChartFrameTypes {
        Regular = 0,
        RectangleWithShadow = 4,
    }

    enum XLChartTrendRegressionTypes {
        Polynomial = 0,
        Exponential = 1,
        Logarithmic = 2,
        Power = 3,
        MovingAverage = 4,
    }

    /// <summary>
    /// Numbering starts at 1, so a zero-initialized field of this type holds a value with no name.
    /// The same is true for the error bar source, text display, text alignment, scatter bubble,
    /// picture format and picture type enums.
    /// </summary>
    enum XLChartErrorBarTypes {
        XDirectionPlus = 1,
        XDirectionMinus = 2,
        YDirectionPlus = 3,
        YDirectionMinus = 4,
    }

    enum XLChartErrorBarSources {
        Percentage = 1,
        FixedValue = 2,
        StandardDeviation = 3,
        Custom = 4,
        StandardError = 5
    }

    enum XLChartTextDisplayModes {
        Transparent = 1,
        Opaque = 2,
    }

    enum XLChartLegendSpacing {
        Close = 0x00, // 0
        Medium = 0x01, // 1
        Open = 0x02, // 2
    }

    enum XLChartSheetPlotEmptyAs {
        NotPlotted = 0,
        Zero = 1,
        Interpolated = 2
    }

    enum XLChartDefaultTextModes {
        ShowLabels = 0,
        ValuesAndPercents = 1,
        All = 2,
    }

    enum XLChartAIReferenceTypes {
        Default = 0,
        DirectEntry = 1,
        LinkedToSheet = 2,
        NotUsed = 3,
        ErrorReported = 4,
    }

    enum XLChartAILinkModes {
        TitleOrText = 0,
        Values = 1,
        Categories = 2,
        BubbleRadius = 3,
    }

    /// <summary>
    /// The gridline values match XLChartLineFormatModes, but AxisLine and WallOrFloor do not: they
    /// are 0 and 3 here but 3 and 4 there. A direct cast between the two enums therefore maps these
    /// two to different members.
    /// </summary>
    enum XLChartAxisLineFormat {
        AxisLine = 0,
        MajorGridline = 1,
        MinorGridline = 2,
        WallOrFloor = 3,
    }

    public enum XLChartScatterBubbleTypes {
        Area = 1,
        Width = 2
    }

    enum XLChartPieTypes {
        Normal = 0,
        // In 2nd slice
        Pie = 1,
        // In 2nd chart
        Bar = 2,
    }

    enum XLChartPieSplitTypes {
        Position = 0,
        Value = 1,
        Percent = 2,
        Custom = 3,
    }

    enum XLChartTextLabelPlacements {
        Default = 0,
        Outside = 1,
        Inside = 2,
        Center = 3,
        Axis = 4,
        Above = 5,
        Below = 6,
        Left = 7,
        Right = 8,
        Auto = 9,
        Moved = 10,
    }

    enum XLChartTextVerticalAlignments {
        Top = 1,
        Center = 2,
        Bottom = 3,
        Justify = 4
    }

    enum XLChartTextHorizontalAlignments {
        Left = 1,
        Center = 2,
        Right = 3,
        Justify = 4
    }

    /// <summary>
    /// Values 5 and 6 are unnamed; NotDocked jumps to 7.
    /// </summary>
    enum XLChartLegendTypes {
        Bottom = 0,
        Corner = 1,
        Top = 2,
        Right = 3,
        Left = 4,
        NotDocked = 7
    }

    enum XLChartPictFormats {
        WindowsMetaFile = 2,
        WindowsBitmap = 9
    }

    enum XLChartPictTypes {
        Stretched = 1,
        Stacked = 2,
        StachedAndScaled = 3,
    }
}
