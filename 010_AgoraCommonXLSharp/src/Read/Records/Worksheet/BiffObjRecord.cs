/*
 * Splits an object record into its list of sub-records, which are exposed through Count, the
 * indexer and the text members.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Worksheet.Obj;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffObjRecord : BiffBaseRecord
    {
        List<ObjBaseRecord> _objs=new List<ObjBaseRecord>();

        public BiffObjRecord(BiffRecord record) : base(record)
        {
            // The first sub-record is always read at offset 0 and added before any check, so the
            // list is never empty.
            ObjBaseRecord objBase = ObjFactory.ReadObjRecord(Record);

            _objs.Add(objBase);
            // Each next sub-record starts at the previous offset plus that sub-record's Length and
            // ObjBaseRecord.HeaderSize; if the first has Length 18, the second starts at 18 +
            // HeaderSize. Reading stops once an End sub-record has been added, and it stays in the
            // list. Reading also stops when the offset reaches the record length.
            int offset = objBase.Length+ObjBaseRecord.HeaderSize;
            while (objBase.Type != XLObjRecordTypes.End)
            {
                objBase = ObjFactory.ReadObjRecord(Record,offset);
                offset += objBase.Length+ObjBaseRecord.HeaderSize;
                _objs.Add(objBase);
                if (offset >= Record.Length)
                    break;
            }
        }

        public int Count
        {
            get { return _objs.Count; }
        }

        public ObjBaseRecord this[int index]
        {
            get { return _objs[index]; }
        }

        public override string ToString()
        {
            return base.ToString() + ": "+_objs.Count+" Obj Records";
        }

        public override string RecordInformation
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Object Record Information");
                sb.AppendLine(" "+_objs.Count+" Records defined");
                for (int i = 0; i < _objs.Count; i++)
                {
                    sb.AppendLine(" "+(i+1)+" "+_objs[i].ToString());
                }
                return sb.ToString();
            }
        }
    }
}
