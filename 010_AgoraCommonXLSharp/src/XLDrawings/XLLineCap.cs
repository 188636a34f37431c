namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the end of the line formating.
    /// </summary>
    public enum XLLineCap {
        /// <summary>
        /// Round is 0, so a zeroed value is a round cap.
        /// </summary>
        Round = 0,
        Square = 1,
        Flat = 2
    }
}
