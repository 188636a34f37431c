/*
 * Holds the text box layout settings of one drawn shape (margins, wrapping, anchoring, direction
 * and fitting) as values any code can read and only this assembly can set.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// The text box properties of one drawn shape, filled in internally when drawings are read.
    /// </summary>
    public class XLShapeTextProperties {
        /// <summary>
        /// Values start at zero, false or the enum's zero value until the reader fills them.
        /// </summary>
        internal XLShapeTextProperties() { }

        public int TXID { get; internal set; }
        /// <summary>
        /// The four margins are kept as the integers read, with no unit conversion in this class.
        /// </summary>
        public int TextMarginLeft { get; internal set; }
        public int TextMarginTop { get; internal set; }
        public int TextMarginRight { get; internal set; }
        public int TextMarginBottom { get; internal set; }
        public XLTextWrapModes WrapMode { get; internal set; }
        public int ScaleText { get; internal set; }
        public XLTextAnchors AnchorText { get; internal set; }
        public XLTextFlows TextFlow { get; internal set; }
        public XLFontDirection FontDirection { get; internal set; }
        public XLTextDirection TextDirection { get; internal set; }
        public bool FitTextToShape { get; internal set; }
        public bool FitShapeToText { get; internal set; }
        public bool RotateText { get; internal set; }
        public bool AutoTextMargin { get; internal set; }
        public bool SelectText { get; internal set; }
    }
}
