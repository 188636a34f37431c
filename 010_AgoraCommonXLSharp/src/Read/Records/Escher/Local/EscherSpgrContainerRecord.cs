/*
 * Group container record that decodes no fields and passes true as the base's last argument, like
 * the other containers.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherSpgrContainerRecord : EscherBaseRecord
    {
        public EscherSpgrContainerRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.SpgrContainer, length, version, offset, record, true)
        {
        }
    }
}
