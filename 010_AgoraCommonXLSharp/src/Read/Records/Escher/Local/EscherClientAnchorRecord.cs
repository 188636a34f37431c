/*
 * Decodes a client anchor record into an XLLocation. X1, Y1, X2 and Y2 are each set from two
 * consecutive 2-byte values. The result is fixed at construction and read back through
 * AnchorLocation or ToString.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherClientAnchorRecord : EscherBaseRecord
    {
        private XLLocation _anchorLocation = new XLLocation();

        public EscherClientAnchorRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.ClientAnchor, length, version, offset, record, false)
        {
            // Unlike the child anchor, reading starts at offset+2, so the first two bytes of the
            // fields are skipped. The eight values come from offset+2 through offset+17, which
            // means 18 bytes must be present from offset.
            int first = IntegerHelper.getInt2(Record.Data, offset + 2);
            int second = IntegerHelper.getInt2(Record.Data, offset + 4);
            _anchorLocation.setX1(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 6);
            second = IntegerHelper.getInt2(Record.Data, offset + 8);
            _anchorLocation.setY1(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 10);
            second = IntegerHelper.getInt2(Record.Data, offset + 12);
            _anchorLocation.setX2(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 14);
            second = IntegerHelper.getInt2(Record.Data, offset + 16);
            _anchorLocation.setY2(first, second);
        }

        public XLLocation AnchorLocation
        {
            get { return _anchorLocation; }
        }

        public override string ToString()
        {
            string s = "Client Anchor Information\r\n";
            s += " Anchor Location = " + _anchorLocation.ToString() + "\r\n";

            return s;
        }
    }
}
