namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the width of the arrow head while displaying.
    /// </summary>
    public enum XLLineEndWidth {
        /// <summary>
        /// Narrow is 0, so a zeroed value gives a narrow line end.
        /// </summary>
        Narrow = 0,
        Medium = 1,
        Wide = 2
    }
}
