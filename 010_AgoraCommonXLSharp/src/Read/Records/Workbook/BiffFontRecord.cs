/*
 * Decodes one font-table record into an XLFont. Fixed two-byte fields sit at the start, followed
 * by a name whose layout depends on the BIFF8 flag the caller passes in.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// One entry of the font table.
    /// </summary>
    internal class BiffFontRecord : BiffBaseRecord
    {
        private XLFont _font;

        public BiffFontRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            byte[] d = Record.Data;
            int height = IntegerHelper.getInt2(d);
            int options = IntegerHelper.getInt2(d, 2);
            int colourIndex = IntegerHelper.getInt2(d, 4);
            int weight = IntegerHelper.getInt2(d, 6);
            int escapement = IntegerHelper.getInt2(d, 8);
            int underline = d[10];
            // The name's character count is at byte 14. In BIFF8, byte 15 is a flag whose low bit
            // selects two-byte characters, and the text starts at 16; otherwise one-byte text
            // starts at 15.
            int length = d[14];
            string name;
            if (isBiff8)
                name = (d[15] & 0x01) != 0 ? StringHelper.getUnicodeString(d, 16, length) : StringHelper.getASCIIString(d, 16, length);
            else
                name = StringHelper.getASCIIString(d, 15, length);

            // Only bits 0x02 and 0x08 of the options are passed on, as the two flags. The
            // underline byte is cast straight to the enum, so a value the enum does not name stays
            // a bare number.
            _font = new XLFont(name, height, weight, (options & 0x02) != 0, (options & 0x08) != 0,
                (XLFontUnderlineStyle)underline, colourIndex, escapement);
        }

        public XLFont Font { get { return _font; } }

        /// <summary>
        /// The description adds the font's own string form to the base record's text.
        /// </summary>
        public override string RecordInformation
        {
            get { return base.RecordInformation + ": " + _font; }
        }
    }
}
