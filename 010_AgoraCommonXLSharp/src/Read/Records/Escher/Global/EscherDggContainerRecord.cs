/*
 * Builds the DggContainer record, fixing its type and passing true as the base constructor's final
 * flag.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
    internal class EscherDggContainerRecord : EscherBaseRecord
    {
        public EscherDggContainerRecord(int length, int version, int offset, BiffRecord record) : base(XLEscherRecordTypes.DggContainer, length, version, offset, record,true) { }
    }
}
