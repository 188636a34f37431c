namespace Agora.Common.XLSharp.XLCharting.Formats {
  /// <summary>
  /// Specifies the position of minor and major tick labels.
  /// </summary>
  public enum XLChartTickPositions {
    /// <summary>
    /// Tick labels are invisible.
    /// </summary>
    Invisible = 0,
    /// <summary>
    /// When used for tick labels, this corresponds to Low position. When used for
    /// label labels, it specifies that the tick marks are to be displyed level with the label marks
    /// that is to say at Tick type is ignore.
    /// </summary>
    Low = 1,
    /// <summary>
    /// Corresponds to a Hight tick label position. Shouldn't be used with labels.
    /// </summary>
    Hight = 2,
    /// <summary>
    /// Corresponds to a Next To Axis tick label position. Shouldn't be used with labels.
    /// </summary>
    Next = 3
  }
}
