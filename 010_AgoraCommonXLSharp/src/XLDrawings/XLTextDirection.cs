namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the direction in which the text is displayed.
    /// </summary>
    public enum XLTextDirection {
        /// <summary>
        /// Usual language direction.
        /// </summary>
        LeftToRight = 0,
        /// <summary>
        /// Right to left.
        /// </summary>
        RightToLeft = 1,
        /// <summary>
        /// Identical to LeftToRight.
        /// </summary>
        Context = 2
    }
}
