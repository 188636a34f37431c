/*
 * Internal chart enums: setting modes numbered 0 to 14 in declaration order, and line-format modes
 * whose Nothing member is 0.
 */
using Agora.Common.XLSharp.Read.Records.Chart;


namespace Agora.Common.XLSharp.Read {
    enum XLChartSettingModes {
        Nothing,
        Series,
        SeriesDataFormat,
        DataFormat,
        DropBar,
        DirectInput,
        ChartFormatting,
        Legend,
        LegendException,
        Text,
        Frame,
        AxisParent,
        Axis,
        ChartTitle,
        ChartFormat,
    }

    enum XLChartLineFormatModes {
        Nothing = 0,
        MajorGridlines = 1,
        MinorGridlines = 2,
        AxisLine = 3,
        WallOrFloor = 4,
    }
}
