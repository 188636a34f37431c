/*
 * Holds the WordArt text settings of one drawn shape as values any code can read and only this
 * assembly can set; each value is stored as given, with no parsing or validation here.
 */
namespace Agora.Common.XLSharp.XLDrawings {
    /// <summary>
    /// The WordArt text properties of one drawn shape, filled in internally when drawings are read.
    /// </summary>
    public class XLShapeGeoTextProperties {
        /// <summary>
        /// Only this assembly can create one; strings stay null, flags false and numbers zero until
        /// the reader sets them.
        /// </summary>
        internal XLShapeGeoTextProperties() { }

        /// <summary>
        /// The text is kept in two independent forms, plain Unicode and RTF, and nothing here keeps
        /// them in step, so either may be null while the other is set.
        /// </summary>
        public string TextUnicode { get; internal set; }
        public string TextRTF { get; internal set; }
        public XLGeoTextAlignments TextAlignment { get; internal set; }
        public int TextPointSize { get; internal set; }
        public double TextSpacing { get; internal set; }
        public string FontFamilyName { get; internal set; }
        public bool IsReverseRowOrder { get; internal set; }
        public bool HasTextEffect { get; internal set; }
        public bool RotateCharacters { get; internal set; }
        public bool KernCharacters { get; internal set; }
        public bool Tight { get; internal set; }
        public bool Stretch { get; internal set; }
        public bool ShrinkFit { get; internal set; }
        public bool BestFit { get; internal set; }
        public bool Normalize { get; internal set; }
        public bool NoMeasure { get; internal set; }
        public bool IsBold { get; internal set; }
        public bool IsItalic { get; internal set; }
        public bool IsUnderline { get; internal set; }
        public bool IsShadow { get; internal set; }
        public bool IsSmallCaps { get; internal set; }
        public bool IsStrikeThrough { get; internal set; }
    }
}
