/*
 * Wraps a drawing record and parses its Escher record tree lazily, on first request.
 */
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Escher;
namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffMSODrawingRecord : BiffBaseRecord
    {
        EscherBaseRecord _rootEscherRecord;

        public BiffMSODrawingRecord(BiffRecord record): base(record)
        {
        }

        public EscherBaseRecord RootEscherRecord
        {
            get 
            {
                // The root is read from offset 0 on first access and then cached. A null result is
                // not cached, so parsing would run again on the next access.
                if (_rootEscherRecord == null)
                {
                    _rootEscherRecord = EscherRecordFactory.ReadEscherRecord(Record, 0);
                }
                return _rootEscherRecord;
            }
        }


    }
}
