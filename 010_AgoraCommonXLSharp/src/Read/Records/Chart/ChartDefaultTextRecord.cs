/*
 * Reads a chart's default-text mode from the first two bytes of the record and exposes it as an
 * enum value.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartDefaultTextRecord : BiffBaseRecord
    {
        /// <summary>
        /// The constructor always overwrites this initial value.
        /// </summary>
        private XLChartDefaultTextModes _mode = XLChartDefaultTextModes.All;

        public ChartDefaultTextRecord(
            BiffRecord record )
            : base(record)
        {
            // The cast does not check the value, so a number with no named member is kept, and
            // RecordInformation prints it as a number.
            _mode = (XLChartDefaultTextModes)IntegerHelper.getInt2(Record.Data);
        }
        public XLChartDefaultTextModes Mode { get { return _mode; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Default Text Record");
                info.AppendLine("  Mode = " + _mode);
                    
                return info.ToString();
            }
        }
    }
}
