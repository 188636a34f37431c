/*
 * Decodes a chart line-group record whose first two bytes are a flag word: bit 0 stacked, bit 1
 * percentages, bit 2 shadow. The constructor sets the three booleans once, and the properties and
 * summary only read them.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartLineRecord : BiffBaseRecord
    {
        /// <summary>
        /// The constructor overwrites these false initializers in every case.
        /// </summary>
        private bool _isStacked = false;
        private bool _isPercentages = false;
        private bool _hasShadow;

        public ChartLineRecord(
            BiffRecord record )
            : base(record)
        {
            // Flags 0x0003 give stacked percentages without shadow, and bits above 2 have no
            // effect.
            int flags = IntegerHelper.getInt2(Record.Data);
            _isStacked = (flags & 1) != 0;
            _isPercentages = (flags & 2) != 0;
            _hasShadow = (flags & 4) != 0;
        }

        public bool IsPercentages { get { return _isPercentages; } }
        public bool IsStacked { get { return _isStacked; } }
        public bool HasShadow { get { return _hasShadow; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Line Record");
                info.AppendLine("  Is Stacked = " + _isStacked);
                info.AppendLine("  Is Percentages = " + _isPercentages);
                info.AppendLine("  Has Shadow = " + _hasShadow);
                return info.ToString();
            }
        }

        private enum Flags
        {
            Stacked = 0x0001,
            Percentage = 0x0002,
            Shadow = 0x0004
        }
    }
}
