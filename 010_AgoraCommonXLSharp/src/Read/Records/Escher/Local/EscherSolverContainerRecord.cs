/*
 * Container record with no fields of its own; it passes true as the base's final argument, unlike
 * the data records.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherSolverContainerRecord : EscherBaseRecord
    {
        public EscherSolverContainerRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.SolverContainer, length, version, offset, record, true)
        {
        }
    }
}
