using System.Linq;

namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// Specifies the text anchors.
    /// </summary>
    public enum XLTextAnchors {
        /// <summary>
        /// Text is displayed 1 line from top.
        /// </summary>
        Top = 0,
        /// <summary>
        /// The text is horizontally centered.
        /// </summary>
        Middle = 1,
        /// <summary>
        /// The text is displayed 1 line from the bottom.
        /// </summary>
        Bottom = 2,
        /// <summary>
        /// The text is displayed 2 lines from top.
        /// </summary>
        TopCentered = 3,
         /// <summary>
        /// The text is horizontally anchored in the middle and centered.
        /// </summary>
        MiddleCentered = 4,
        /// <summary>
        /// The text is displayed 2 lines from the bottom.
        /// </summary>
        BottomCentered = 5,
        /// <summary>
        /// Text is displayed 1 line from the top, but the text is in a font smaller
        /// than the minimum font size so that each line spacing may be different
        /// throughout the displayed text.
        /// </summary>
        TopBaseline = 6,
        /// <summary>
        /// Text is displayed 1 line from the bottom, but the text is in a font smaller
        /// than the minimum font size so that each line spacing may be different
        /// throughout the displayed text.
        /// </summary>
        BottomBaseline = 7,
        /// <summary>
        /// Text is displayed 2 lines from the top, but the text is in a font smaller
        /// than the minimum font size so that each line spacing may be different
        /// throughout the displayed text.
        /// </summary>
        TopCenteredBaseline = 8,
        /// <summary>
        /// Text is displayed 2 lines from the bottom, but the text is in a font smaller
        /// than the minimum font size so that each line spacing may be different
        /// throughout the displayed text.
        /// </summary>
        BottomCenteredBaseline = 9
    }
}
