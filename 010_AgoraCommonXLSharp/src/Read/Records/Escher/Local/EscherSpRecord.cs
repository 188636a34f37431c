/*
 * Reads a shape record made of a 4-byte shape ID and a 4-byte flag word. ToString shows the base
 * Instance value as an XLShapePrimatives name and splits the flags into twelve named bits.
 */
using System;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherSpRecord : EscherBaseRecord
    {
        private int _shapeID = 0;
        private int _flags = 0;

        public EscherSpRecord(int length, int version,
                              int offset, BiffRecord record)
            : base(XLEscherRecordTypes.Sp, length, version, offset, record, false)
        {
            // The shape ID is at offset and the flags at offset+4, so 8 bytes are read.
            _shapeID = IntegerHelper.getInt4(Record.Data, offset);
            _flags = IntegerHelper.getInt4(Record.Data, offset + 4);
        }

        public int ShapeID
        {
            get { return _shapeID; }
        }

        public int Flags
        {
            get { return _flags; }
        }

        public override String ToString()
        {
            string result = "Shape Record Information\r\n";
            result += " Shape ID = " + _shapeID + "\r\n";
            // Enum formatting prints the member name when Instance matches a defined
            // XLShapePrimatives value, and the bare number otherwise.
            result += " Instance = " + (XLShapePrimatives)Instance + "\r\n";
            result += " Flags = " + _flags + "\r\n";
            // Each line tests one bit, from 0x0001 up to 0x0800. For example, flags 0x0A00 show
            // HaveAnchor and HaveShapeProperty as True and all others as False. Bits above 0x0800
            // appear only in the raw Flags value.
            result += "  In Group = " + ((_flags & 0x0001) != 0) + "\r\n";
            result += "  Child = " + ((_flags & 0x0002) != 0) + "\r\n";
            result += "  Patriarch = " + ((_flags & 0x0004) != 0) + "\r\n";
            result += "  Deleted = " + ((_flags & 0x0008) != 0) + "\r\n";
            result += "  OleShape = " + ((_flags & 0x0010) != 0) + "\r\n";
            result += "  HaveMaster = " + ((_flags & 0x0020) != 0) + "\r\n";
            result += "  FlipHorizontal = " + ((_flags & 0x0040) != 0) + "\r\n";
            result += "  FlipVertical = " + ((_flags & 0x0080) != 0) + "\r\n";
            result += "  Connector = " + ((_flags & 0x0100) != 0) + "\r\n";
            result += "  HaveAnchor = " + ((_flags & 0x0200) != 0) + "\r\n";
            result += "  Background = " + ((_flags & 0x0400) != 0) + "\r\n";
            result += "  HaveShapeProperty = " + ((_flags & 0x0800) != 0) + "\r\n";

            return result;
        }
    }
}
