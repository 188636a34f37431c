/*
 * Parses the record's Escher tree from byte 0 only when RootEscherRecord is first read, and caches
 * the result so later reads return the same object.
 */
using Agora.Common.XLSharp.Read.Records.Escher;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    public class BiffMSODrawingGroupRecord : BiffBaseRecord
    {
        EscherBaseRecord _rootEscherRecord;

        public BiffMSODrawingGroupRecord(BiffRecord record) : base(record) {}

        public EscherBaseRecord RootEscherRecord
        {
            get
            {
                if (_rootEscherRecord == null)
                {
                    _rootEscherRecord = EscherRecordFactory.ReadEscherRecord(Record, 0);
                }
                return _rootEscherRecord;
            }
        }
    }
}
