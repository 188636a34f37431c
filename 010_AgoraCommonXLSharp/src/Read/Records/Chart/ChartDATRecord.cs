/*
 * Decodes a chart data-table options record. The constructor reads one two-byte flag word from the
 * start of the record data and splits it into four booleans. The read-only properties expose those
 * booleans, and RecordInformation prints them as an indented, multi-line summary.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartDATRecord : BiffBaseRecord
    {
        private bool _hasHorizontalBorder;
        private bool _hasVerticalBorder;
        private bool _hasBorderOutline;
        private bool _isShowSeriesKey;

        public ChartDATRecord(
            BiffRecord record )
            : base(record)
        {
            // Bits 0 to 3 are horizontal border, vertical border, outline and series key, and any
            // higher bits are ignored. For example, flags 0x0005 set the horizontal border and the
            // outline only.
            int flags = IntegerHelper.getInt2(Record.Data);
            _hasHorizontalBorder = (flags & 1) != 0;
            _hasVerticalBorder = (flags & 2) != 0;
            _hasBorderOutline = (flags & 4) != 0;
            _isShowSeriesKey = (flags & 8) != 0;
        }
        public bool HasHorizontalBorder { get { return _hasHorizontalBorder; } }
        public bool HasVerticalBorder { get { return _hasVerticalBorder; } }
        public bool HasBorderOutline { get { return _hasBorderOutline; } }
        public bool IsShowSeriesKey { get { return _isShowSeriesKey; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Data Table Options Record");
                info.AppendLine("  Has Horizontal Border = " + _hasHorizontalBorder);
                info.AppendLine("  Has Vertical Border = " + _hasVerticalBorder);
                info.AppendLine("  Has Border Outline = " + _hasBorderOutline);
                info.AppendLine("  Is Show Series = " + _isShowSeriesKey);
                return info.ToString();
            }
        }

        private enum Flags
        {
            HasBorderHorizontal = 0x0001,
            HasBorderVertical = 0x0002,
            HasBorderOutline = 0x0004,
            ShowSeriesKey = 0x0008
        }
    }
}
