namespace Agora.Common.XLSharp.XLCharting {
  /// <summary>
  /// Specifies the axis types.
  /// </summary>
  public enum XLChartAxisTypes {
    /// <summary>
    /// The Category or X axis.
    /// </summary>
    CategoryOrX = 0,
    /// <summary>
    /// The value axis. This is the Y axis for all but bubble and scatter charts.
    /// </summary>
    Value = 1,
    /// <summary>
    /// The series axis for 3D charts. This usually contains dates or times.
    /// </summary>
    Series = 2
  }
}
