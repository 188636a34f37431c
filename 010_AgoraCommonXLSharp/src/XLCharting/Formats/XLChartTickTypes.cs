namespace Agora.Common.XLSharp.XLCharting.Formats {
  /// <summary>
  /// Specifies the types of tick marks.
  /// </summary>
  public enum XLChartTickTypes {
    /// <summary>
    /// No tick marks.
    /// </summary>
    Invisible = 0,
    /// <summary>
    /// Tick markes mark the inside of the chart plot area.
    /// </summary>
    Inside = 1,
    /// <summary>
    /// Tick marks mark the outside of the chart plot area.
    /// </summary>
    Outside = 2,
    /// <summary>
    /// Tick marks mark the inside and outside of the chart area.
    /// </summary>
    Cross = 3
  }
}
