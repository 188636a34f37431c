namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies text flow orientation.
    /// </summary>
    public enum XLTextFlows {
        /// <summary>
        /// Horizontally non letters are on their sides. Normal horizontal text.
        /// </summary>
        HorizontalNon = 0,
        /// <summary>
        /// Vertical letters are rotated 90 counter clock wise. Roate all text 270.
        /// </summary>
        TopToBottomFont = 1,
        /// <summary>
        /// Bottom to top non-letters are rotated 270 counter clock wise. Rotate all text 90.
        /// </summary>
        BottomToTopNon = 2,
        /// <summary>
        /// Vertical all non letters on their sides. Rotate all texts 270.
        /// </summary>
        TopToBottomNon = 3,
        /// <summary>
        /// Horizontal letters are rotated 90. Normal horizontal text.
        /// </summary>
        HorizontalFont = 4,
        /// <summary>
        /// Vertical, letters on their sides. Rotate all texts 270.
        /// </summary>
        VerticalNon = 5
    }
}
