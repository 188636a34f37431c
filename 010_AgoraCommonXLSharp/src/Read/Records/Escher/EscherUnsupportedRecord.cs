/*
 * Holds the header and position of an Escher record whose type has no class of its own.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher
{
    internal class EscherUnsupportedRecord : EscherBaseRecord
    {
        public EscherUnsupportedRecord(XLEscherRecordTypes type, int length, int version, int offset, BiffRecord record) : base(type, length, version, offset, record,false) { }
    }
}
