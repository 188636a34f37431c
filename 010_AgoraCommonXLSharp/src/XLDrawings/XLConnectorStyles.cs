namespace Agora.Common.XLSharp.XLDrawings {
  /// <summary>
  /// Specifies the formatting of connection lines.
  /// </summary>
  public enum XLConnectorStyles {
    /// <summary>
    /// None is 3, not 0, so a zeroed value means Straight.
    /// </summary>
    Straight = 0,
    Bent = 1,
    Curved = 2,
    None = 3
  }
}
