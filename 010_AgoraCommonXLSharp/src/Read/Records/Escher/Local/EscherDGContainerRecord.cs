/*
 * Container record with no decoded fields; it passes true as the base's last argument, where the
 * data records pass false.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherDGContainerRecord : EscherBaseRecord
    {
        public EscherDGContainerRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.DgContainer, length, version, offset, record, true)
        {
        }
    }
}
