/*
 * Color scheme record; the constructor forwards its arguments to EscherBaseRecord and decodes no
 * payload.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    internal class EscherColorSchemeRecord : EscherBaseRecord
    {
        public EscherColorSchemeRecord(int length, int version, int offset, BiffRecord record)
            : base(XLEscherRecordTypes.ColorScheme, length, version, offset, record, false)
        {
        }
    }
}
