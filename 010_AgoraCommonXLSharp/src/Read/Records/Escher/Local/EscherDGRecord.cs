/*
 * Reads a drawing record holding a shape count and the last shape ID used. Both are 4-byte
 * integers read in the constructor and shown by ToString.
 */
using System;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherDGRecord : EscherBaseRecord
    {
        private int _shapeCount = 0;
        private int _lastShapeID = 0;

        public EscherDGRecord(Int32 length, Int32 version, Int32 offset, BiffRecord record)
            : base(XLEscherRecordTypes.Dg, length, version, offset, record, false)
        {
            // The count comes from the first 4 bytes at offset and the last shape ID from the next
            // 4, so 8 bytes are needed.
            _shapeCount = IntegerHelper.getInt4(Record.Data, offset);
            _lastShapeID = IntegerHelper.getInt4(Record.Data, offset + 4);
        }

        public int ShapeCount
        {
            get { return _shapeCount; }
        }

        public int LastShapeID
        {
            get { return _lastShapeID; }
        }

        public override string ToString()
        {
            string result = "Drawing Record Information\r\n";
            result += " Shape Count = " + _shapeCount + "\r\n";
            result += " Last Shape ID used = " + _lastShapeID + "\r\n";

            return result;
        }
    }
}
