/*
 * Reads the distance of a pie slice from the first two bytes of a pie-format record, and
 * RecordInformation prints it with a percent sign.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartPieFormatRecord : BiffBaseRecord
    {
        private int _distance;

        public ChartPieFormatRecord(
            BiffRecord record )
            : base(record)
        {
            // The value is stored as read, with no scaling or range check, so 25 is reported as
            // "25%".
            _distance = IntegerHelper.getInt2(Record.Data);
        }

        public int Distance { get { return _distance; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Pie Format Record");
                info.AppendLine("  Distance = " + _distance + "%");
                    
                return info.ToString();
            }
        }
    }
}
