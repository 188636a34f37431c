namespace Agora.Common.XLSharp.XLCharting {
  /// <summary>
  /// Specifies which chart object is linked to a data range.
  /// </summary>
  public enum XLChartObjectLinkTypes {
    /// <summary>
    /// The entire chart.
    /// </summary>
    EntireChart = 1,
    /// <summary>
    /// Specifies data range for Y axis.
    /// </summary>
    ValueAxis = 2,
    /// <summary>
    /// Specifies data range for X axis, except in bubble or scatter charts.
    /// </summary>
    CategoryAxis = 3,
    /// <summary>
    /// Specifies data ranges for values in data series.
    /// </summary>
    DataSeries = 4,
    /// <summary>
    /// Specifies data ranges for data series labels in 3D charts.
    /// </summary>
    SeriesAxis = 7
  }
}
