/*
 * Reads the gap setting of a chart drop-bar record as a single two-byte value at the start of the
 * record data. Gap and RecordInformation report it.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartDropBarRecord : BiffBaseRecord
    {
        private int _gap;

        public ChartDropBarRecord(
            BiffRecord record )
            : base(record)
        {
            // Only the first two bytes are read, and any further data in the record is ignored.
            _gap = IntegerHelper.getInt2(Record.Data);
        }

        public int Gap { get { return _gap; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Drop Bar Record");
                info.AppendLine("  Gap = " + _gap);
                return info.ToString();
            }
        }
    }
}
