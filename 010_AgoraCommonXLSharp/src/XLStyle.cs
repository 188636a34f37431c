/*
 * Holds one extended format as the workbook read it: indexes into the font, number-format and
 * colour tables, plus alignment, protection, fill and four borders.
 */
namespace Agora.Common.XLSharp
{
    /// <summary>
    /// An extended format (XF) of the workbook, as the cells refer to it by index.
    /// </summary>
    public class XLStyle
    {
        /// <summary>
        /// Each side starts as a border with no line and has only a getter, so the same XLBorder
        /// object is returned on every read.
        /// </summary>
        private XLBorder _borderLeft = new XLBorder(XLBorderLineStyles.None);
        private XLBorder _borderRight = new XLBorder(XLBorderLineStyles.None);
        private XLBorder _borderTop = new XLBorder(XLBorderLineStyles.None);
        private XLBorder _borderBottom = new XLBorder(XLBorderLineStyles.None);

        internal XLStyle()
        {
            // Vertical alignment starts at Bottom; every other property starts at its type's zero
            // value.
            VerticalAlignment = XLVerticalAlignments.Bottom;
        }

        /// <summary>
        /// The workbook stores a filler at font position 4, so this index can be used directly as a
        /// position in XLWorkbook.Fonts.
        /// </summary>
        public int FontIndex { get; internal set; }
        /// <summary>
        /// Looked up through XLFormats, an index the file does not define still yields a built-in
        /// string or General.
        /// </summary>
        public int FormatIndex { get; internal set; }
        public bool Locked { get; internal set; }
        public bool Hidden { get; internal set; }
        public XLStyleFormatTypes Type { get; internal set; }
        public int ParentIndex { get; internal set; }
        public XLHorizontalAlignments HorizontalAlignment { get; internal set; }
        public XLVerticalAlignments VerticalAlignment { get; internal set; }
        public bool Wrap { get; internal set; }
        public XLOrientation Orientation { get; internal set; }
        public int Indentation { get; internal set; }
        public bool ShrinkToFit { get; internal set; }
        public XLPattern Pattern { get; internal set; }
        public int PatternColourIndex { get; internal set; }
        public int PatternBackgroundColourIndex { get; internal set; }
        /// <summary>Palette index of the colour the cell is filled with.</summary>
        public int BackgroundColourIndex { get; internal set; }
        public XLBorder BorderLeft { get { return _borderLeft; } }
        public XLBorder BorderRight { get { return _borderRight; } }
        public XLBorder BorderTop { get { return _borderTop; } }
        public XLBorder BorderBottom { get { return _borderBottom; } }
    }
}
