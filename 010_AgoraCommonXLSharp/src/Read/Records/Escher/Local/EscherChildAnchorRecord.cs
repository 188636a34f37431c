/*
 * Decodes a child anchor record into an XLLocation with four coordinates, X1, Y1, X2 and Y2. Each
 * coordinate is built from a pair of consecutive 2-byte values, and the pairs are read in that
 * order from the 16 bytes starting at offset. The location is filled once in the constructor and
 * afterwards is only read through AnchorLocation and ToString.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherChildAnchorRecord : EscherBaseRecord
    {
        private XLLocation _anchorLocation = new XLLocation();

        public EscherChildAnchorRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.ChildAnchor, length, version, offset, record, false)
        {
            // Each setter takes two values read by IntegerHelper.getInt2 from adjacent positions.
            // The pairs sit at offset+0/2, +4/6, +8/10 and +12/14, so reordering these blocks
            // would fill the wrong coordinates.
            int first = IntegerHelper.getInt2(Record.Data, offset);
            int second = IntegerHelper.getInt2(Record.Data, offset + 2);
            _anchorLocation.setX1(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 4);
            second = IntegerHelper.getInt2(Record.Data, offset + 6);
            _anchorLocation.setY1(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 8);
            second = IntegerHelper.getInt2(Record.Data, offset + 10);
            _anchorLocation.setX2(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 12);
            second = IntegerHelper.getInt2(Record.Data, offset + 14);
            _anchorLocation.setY2(first, second);
        }

        public XLLocation AnchorLocation
        {
            get { return _anchorLocation; }
        }

        public override string ToString()
        {
            string s = "Child Anchor Information\r\n";
            s += " Anchor Location = " + _anchorLocation.ToString() + "\r\n";

            return s;
        }
    }
}
