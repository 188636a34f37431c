/*
 * Reads the common object data subrecord from the shared BiffRecord at a caller-given offset:
 * object type, object id and option flags are three 16-bit values at offset, offset + 2 and offset
 * + 4.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Obj
{
    internal class ObjCommonObjectDataRecord : ObjBaseRecord
    {
        // Variables

        private XLCommonObjectDataTypes _cotype;
        private int _objectID;
        private int _objFlags;

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="offset"></param>
        /// <param name="length"></param>
        /// <param name="record">Biff record</param>
        public ObjCommonObjectDataRecord(int offset, int length, BiffRecord record) : base(XLObjRecordTypes.CommonObjectData,record,offset,length)
        {
            // The offset indexes the whole record's data, not a slice, so the caller has to pass
            // the absolute position of these fields.
            _cotype = (XLCommonObjectDataTypes) IntegerHelper.getInt2(Record.Data, offset);
            _objectID = IntegerHelper.getInt2(Record.Data, offset + 2);
            _objFlags = IntegerHelper.getInt2(Record.Data, offset + 4);
        }

        // Properties

        public XLCommonObjectDataTypes CommonObjectType
        {
            get { return _cotype; }
        }

        public int ObjectID
        {
            get { return _objectID; }
        }

        public int ObjectFlags
        {
            get { return _objFlags; }
        }

        /// <summary>
        ///  returns the object as a string for debug purpose
        /// </summary>
        public override string ToString()
        {
            // The object flags are not included in this text.
            return "Common Object Data, ID = " + _objectID + ", Type = " + _cotype;
        }
    }
}
