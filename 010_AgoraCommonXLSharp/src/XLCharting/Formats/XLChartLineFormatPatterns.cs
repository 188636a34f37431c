namespace Agora.Common.XLSharp.XLCharting.Formats
{
    /// <summary>
    /// The line pattern of a chart line format record.
    /// </summary>
    public enum XLChartLineFormatPatterns
    {
        Solid = 0,
        Dash = 1,
        Dot = 2,
        DashDot = 3,
        DashDotDot = 4,
        None = 5,
        DarkGray = 6,
        MediumGray = 7,
        LightGray = 8
    }
}
