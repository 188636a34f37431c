/*
 * Turns one sub-record inside a BIFF object record into an object. It reads a two-byte type and a
 * two-byte length at the given offset in the record's data. The type picks which class wraps the
 * bytes that follow the header. Types without their own class become UnsupportedObjRecord, which
 * keeps the type so ToString can report it.
 */
using System;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Obj
{
    internal class ObjFactory
    {
        /// <summary>
        /// Reads the sub-record at the very start of the record's data.
        /// </summary>
        public static ObjBaseRecord ReadObjRecord(BiffRecord record) 
        {
            return ReadObjRecord(record, 0);
        }
        public static ObjBaseRecord ReadObjRecord(BiffRecord record, int offset)
        {

            XLObjRecordTypes  _type = XLObjRecordTypes.End;
            int _length = 0;

            // Type and length are both read before the switch, so even an End entry has its length
            // field consumed.
            _type = (XLObjRecordTypes) IntegerHelper.getInt2(record.Data, offset);
            _length = IntegerHelper.getInt2(record.Data, offset + 2);

            switch (_type)
            {
                case XLObjRecordTypes.End:
                    return new ObjEndRecord();
                case XLObjRecordTypes.CommonObjectData:
                    return new ObjCommonObjectDataRecord(offset + ObjBaseRecord.HeaderSize, _length, record);
            }

            // Any type not matched above ends here, with the same payload offset and length a
            // supported record would get.
            return new UnsupportedObjRecord(_type, offset + ObjBaseRecord.HeaderSize, _length, record);
        }
    }

    internal class UnsupportedObjRecord : ObjBaseRecord
    {
        public UnsupportedObjRecord(XLObjRecordTypes type, int offset, int length, BiffRecord record)
            : base(type, record, offset, length)
        {
        }

        public override string ToString()
        {
            return "Object Record Type = " + Type;
        }
    }
}
