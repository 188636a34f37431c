/*
 * Decodes a legend-entry exception record: a two-byte entry index followed by a two-byte flag word
 * whose two low bits mark the entry as deleted or formatted. The values are fixed at construction
 * and exposed through properties and a three-line summary.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartLegendXNRecord : BiffBaseRecord
    {
        private int _index;
        private bool _isDeleted;
        private bool _isFormatted;

        public ChartLegendXNRecord(
            BiffRecord record )
            : base(record)
        {
            _index = IntegerHelper.getInt2(Record.Data);
            int flags = IntegerHelper.getInt2(Record.Data, 2);
            // Bit 0 is deleted and bit 1 is formatted. Flags 0x0003 set both, and higher bits are
            // ignored.
            _isDeleted = (flags & 1) != 0;
            _isFormatted = (flags & 2) != 0;
        }
        public bool IsFormatted { get { return _isFormatted; } }
        public bool IsDeleted { get { return _isDeleted; } }
        public int Index { get { return _index; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Legend Exception Record");
                info.AppendLine("  Index = " + _index);
                info.AppendLine("  Is Deleted = " + _isDeleted);
                info.AppendLine("  Is Formatted = " + _isFormatted);

                return info.ToString();
            }
        }

        private enum Flags
        {
            Deleted = 0x0001,
            Label = 0x0002
        }
    }
}
