/*
 * Reads the number-format index used by a chart element from the first two bytes of the record.
 * FormatIndex and a one-field summary expose it.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartIFMTRecord : BiffBaseRecord
    {
        private int _formatIndex;

        public ChartIFMTRecord(
            BiffRecord record )
            : base(record)
        {
            // The index is kept as read, and nothing here resolves it to a format.
            _formatIndex = IntegerHelper.getInt2(Record.Data);
        }
        public int FormatIndex { get { return _formatIndex; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Number Format Index Record");
                info.AppendLine("  Format Index = " + _formatIndex);
                    
                return info.ToString();
            }
        }
    }
}
