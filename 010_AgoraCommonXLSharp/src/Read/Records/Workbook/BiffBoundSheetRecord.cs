/*
 * Decodes one sheet entry: a 4-byte stream offset, visibility and type bytes, and a name whose
 * layout depends on the BIFF version.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// Names one sheet and gives the stream offset of its BOF record, its visibility and type.
    /// </summary>
    internal class BiffBoundSheetRecord : BiffBaseRecord
    {
        private int _streamPosition;
        private XLVisibilityFlags _visibility;
        private WorksheetType _type;
        private string _name;

        public BiffBoundSheetRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            _streamPosition = IntegerHelper.getInt4(Record.Data);
            _visibility = (XLVisibilityFlags)(Record.Data[4] & 0x03);
            _type = (WorksheetType)Record.Data[5];
            int length = Record.Data[6];
            // BIFF8 has a flag byte at offset 7 whose bit 0 chooses two-byte characters, and its
            // name starts at 8; BIFF5/7 has no flag byte, so its one-byte characters start at 7.
            if (isBiff8 && (Record.Data[7] & 0x01) != 0)
                _name = StringHelper.getUnicodeString(Record.Data, 8, length);
            else if (isBiff8)
                _name = StringHelper.getASCIIString(Record.Data, 8, length);
            else
                _name = StringHelper.getASCIIString(Record.Data, 7, length);
        }

        public int StreamPosition { get { return _streamPosition; } }
        public XLVisibilityFlags Visibility { get { return _visibility; } }
        public WorksheetType Type { get { return _type; } }
        public string Name { get { return _name; } }

        public override string RecordInformation
        {
            // Appends the name, the type and visibility enum names, and the decimal stream offset
            // to the base text.
            get { return base.RecordInformation + ": " + _name + " (" + _type + ", " + _visibility + ") at " + _streamPosition; }
        }
    }
}
