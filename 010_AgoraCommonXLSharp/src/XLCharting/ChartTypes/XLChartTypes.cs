namespace Agora.Common.XLSharp.XLCharting.ChartTypes {
  /// <summary>
  /// Specifies the chart types supported by this library.
  /// </summary>
   public enum XLChartTypes {
    /// <summary>
    /// A bar, column or line chart. This chart type supports clustering like bar or column
    /// or overlapp like a line chart.
    /// </summary>
    Bar = 0,
    /// <summary>
    /// A pie or doughnut that supports grouping and leaders.
    /// </summary>
    Pie = 1,
    /// <summary>
    /// A line, column or bar chart that supports stocking.
    /// </summary>
    Line = 2,
    /// <summary>
    /// A regular or bubble chart.
    /// </summary>
    Scatter = 3,
    /// <summary>
    /// A line or bar type chart that supports stocking and gaps.
    /// </summary>
    Area = 4,
    /// <summary>
    /// A radar chart
    /// </summary>
    Radar = 5,
    /// <summary>
    /// A contour or 3d surface chart.
    /// </summary>
    Surface = 6,
    /// <summary>
    /// A High-Low-Close type chart.
    /// </summary>
    Stock = 7
  }
}
