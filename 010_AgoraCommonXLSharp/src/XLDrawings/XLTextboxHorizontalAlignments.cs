namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the text horizontal alignment.
    /// </summary>
    public enum XLTextboxHorizontalAlignments {
        /// <summary>
        /// Text is to be aligned to the left.
        /// </summary>
        Left = 1,
        /// <summary>
        /// Text is to be centered.
        /// </summary>
        Center = 2,
        /// <summary>
        /// Text is to be aligned to the right.
        /// </summary>
        Right = 3,
        /// <summary>
        /// Text will be justified.
        /// </summary>
        Justify = 4
    }
}
