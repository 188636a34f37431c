/*
 * OLE object record; the constructor only passes its arguments on to EscherBaseRecord.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherOleObjectRecord : EscherBaseRecord
    {
        public EscherOleObjectRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.OleObject, length, version, offset, record, false)
        {
        }
    }
}
