namespace Agora.Common.XLSharp.XLCharting {
  /// <summary>
  /// Specifies the types of lines drawn in stock charts.
  /// </summary>
  public enum XLChartStockLineTypes {
    /// <summary>
    /// Values 0 to 2 are stored as numbers, so they must not be reordered.
    /// </summary>
    Drop = 0,
    HiLo = 1,
    Series = 2
  }
}
