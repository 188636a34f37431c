/*
 * Reads a single font index from the first two bytes of a chart record and exposes it unchanged
 * through Index and the text summary.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartFontXRecord : BiffBaseRecord
    {
        private int _index;

        public ChartFontXRecord(
            BiffRecord record )
            : base(record)
        {
            // The value is stored as read, and nothing here checks it against a font table.
            _index = IntegerHelper.getInt2(Record.Data);
        }
        public int Index { get { return _index; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Font Index Record");
                info.AppendLine("  Index = " + _index);
                    
                return info.ToString();
            }
        }
    }
}
