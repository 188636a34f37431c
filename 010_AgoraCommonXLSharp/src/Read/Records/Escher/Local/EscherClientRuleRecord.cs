/*
 * Client rule record; the constructor only forwards its header values to EscherBaseRecord and
 * reads nothing more.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherClientRuleRecord : EscherBaseRecord
    {
        public EscherClientRuleRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.ClientRule, length, version, offset, record, false)
        {
        }
    }
}
