/*
 * Decodes one extended format record into an XLStyle that the constructor fills and Style exposes.
 * The protection word and the alignment byte are read for every BIFF version. BIFF8 also yields
 * orientation, indentation, border styles and colours, and the fill pattern and its colours, and
 * ends by choosing the background colour index from the pattern.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.ExtendedXF
{
    /// <summary>
    /// One extended format (XF): font, number format, alignment, borders and fill of a cell or a
    /// style.
    /// </summary>
    internal class BiffXFRecord : BiffBaseRecord
    {
        private XLStyle _style = new XLStyle();

        public BiffXFRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            byte[] d = Record.Data;
            _style.FontIndex = IntegerHelper.getInt2(d);
            _style.FormatIndex = IntegerHelper.getInt2(d, 2);
            int protection = IntegerHelper.getInt2(d, 4);
            _style.Locked = (protection & 0x01) != 0;
            _style.Hidden = (protection & 0x02) != 0;
            _style.Type = (protection & 0x04) != 0 ? XLStyleFormatTypes.Style : XLStyleFormatTypes.Cell;
            // Bits 4 to 15 hold the parent index; a protection word of 0xFFF5 gives locked, not
            // hidden, a style, and parent 0xFFF.
            _style.ParentIndex = (protection >> 4) & 0x0FFF;

            // BIFF5/7 returns after the alignment, so orientation, indentation, borders and fill
            // stay at the XLStyle defaults.
            if (!isBiff8)
            {
                // BIFF5/7: alignment and colours packed differently; only the common parts are read.
                _style.HorizontalAlignment = (XLHorizontalAlignments)(d[6] & 0x07);
                _style.Wrap = (d[6] & 0x08) != 0;
                // A byte 6 of 0x2A gives horizontal 2, wrap on and vertical 2.
                _style.VerticalAlignment = (XLVerticalAlignments)((d[6] >> 4) & 0x07);
                return;
            }

            _style.HorizontalAlignment = (XLHorizontalAlignments)(d[6] & 0x07);
            _style.Wrap = (d[6] & 0x08) != 0;
            _style.VerticalAlignment = (XLVerticalAlignments)((d[6] >> 4) & 0x07);
            _style.Orientation = (XLOrientation)d[7];
            _style.Indentation = d[8] & 0x0F;
            _style.ShrinkToFit = (d[8] & 0x10) != 0;

            int borders1 = IntegerHelper.getInt4(d, 10);
            int borders2 = IntegerHelper.getInt4(d, 14);
            int colours = IntegerHelper.getInt2(d, 18);

            _style.BorderLeft.LineStyle = (XLBorderLineStyles)(borders1 & 0x0F);
            _style.BorderRight.LineStyle = (XLBorderLineStyles)((borders1 >> 4) & 0x0F);
            _style.BorderTop.LineStyle = (XLBorderLineStyles)((borders1 >> 8) & 0x0F);
            _style.BorderBottom.LineStyle = (XLBorderLineStyles)((borders1 >> 12) & 0x0F);
            _style.BorderLeft.ColourIndex = (borders1 >> 16) & 0x7F;
            // Each colour index takes 7 bits, so values run from 0 to 127; masking after the shift
            // keeps them in range even when a high bit makes the int negative.
            _style.BorderRight.ColourIndex = (borders1 >> 23) & 0x7F;
            _style.BorderTop.ColourIndex = borders2 & 0x7F;
            _style.BorderBottom.ColourIndex = (borders2 >> 7) & 0x7F;
            _style.Pattern = (XLPattern)((borders2 >> 26) & 0x3F);
            _style.PatternColourIndex = colours & 0x7F;
            _style.PatternBackgroundColourIndex = (colours >> 7) & 0x7F;
            // A solid fill shows its pattern (foreground) colour; other cells show the background.
            _style.BackgroundColourIndex = _style.Pattern == XLPattern.Solid ? _style.PatternColourIndex : _style.PatternBackgroundColourIndex;
        }

        public XLStyle Style { get { return _style; } }
    }
}
