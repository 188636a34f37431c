namespace Agora.Common.XLSharp.Read.Records.Worksheet.Obj
{
    /// <summary>
    /// The base object class for BIFF records of the Obj type
    /// </summary>
    internal abstract class ObjBaseRecord
    {
        // Variables
        private BiffRecord _record;
        private XLObjRecordTypes _type;
        private int _offset;
        private int _length;

        /// <summary>
        /// A subrecord's data follows this 4-byte header; Offset and Length are measured inside
        /// Record.Data.
        /// </summary>
        public const int HeaderSize = 4; // the size of a standard header (ftcmo and cbcmo fields)

        // Constructors
        public ObjBaseRecord(XLObjRecordTypes type, BiffRecord record, int offset, int length)
        {
            _type = type;
            _record = record;
            _offset = offset;
            _length = length;
        }

        // Properties

        public XLObjRecordTypes Type
        {
            get { return _type; }
        }

        public BiffRecord Record
        {
            get { return _record; }
        }

        public int Length
        {
            get { return _length; }
        }

        public int Offset
        {
            get { return _offset; }
        }
    }
}
