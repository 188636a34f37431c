/*
 * Shape container record that decodes nothing and passes true as the last base argument.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherSpContainerRecord : EscherBaseRecord
    {
        public EscherSpContainerRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.SpContainer, length, version, offset, record, true)
        {
        }
    }
}
