/*
 * Reads a group shape record into an XLLocation holding the group's coordinate system. The
 * location is set once in the constructor from four pairs of 2-byte values and exposed through
 * CoordinateSystem and ToString.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherSpgrRecord : EscherBaseRecord
    {
        private XLLocation _groupCoordinateSystem = new XLLocation();

        public EscherSpgrRecord(int length, int version, int offset,
                                BiffRecord record)
            : base(XLEscherRecordTypes.Spgr, length, version, offset,
                   record, false)
        {
            // The layout matches the child anchor record: pairs at offset+0/2, +4/6, +8/10 and
            // +12/14 fill X1, Y1, X2 and Y2 in turn, 16 bytes in total.
            int first = IntegerHelper.getInt2(Record.Data, offset);
            int second = IntegerHelper.getInt2(Record.Data, offset + 2);
            _groupCoordinateSystem.setX1(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 4);
            second = IntegerHelper.getInt2(Record.Data, offset + 6);
            _groupCoordinateSystem.setY1(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 8);
            second = IntegerHelper.getInt2(Record.Data, offset + 10);
            _groupCoordinateSystem.setX2(first, second);

            first = IntegerHelper.getInt2(Record.Data, offset + 12);
            second = IntegerHelper.getInt2(Record.Data, offset + 14);
            _groupCoordinateSystem.setY2(first, second);
        }

        public XLLocation CoordinateSystem
        {
            get { return _groupCoordinateSystem; }
        }

        public override string ToString()
        {
            string s = "Group Shape Record Information\r\n";
            s += " Coordinate System = " + _groupCoordinateSystem.ToString() + "\r\n";

            return s;
        }
    }
}
