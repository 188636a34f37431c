namespace Agora.Common.XLSharp.XLCharting.Formats {
  /// <summary>
  /// Specifies the background colours for the axis tick marks.
  /// </summary>
  public enum XLChartTickBackgroundModes {
    /// <summary>
    /// Background is fully transparent.
    /// </summary>
    Transparent = 1,
    /// <summary>
    /// Background is coloured with the chart background colour.
    /// </summary>
    Opaque = 2
  }
}
