/*
 * Decodes a chart font-basis record made of five consecutive two-byte values: applied width,
 * applied height, font height, scale and font index. The constructor reads all of them once. The
 * properties and the RecordInformation summary then return the stored values without touching the
 * record data again.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartFBIRecord : BiffBaseRecord
    {
        private int _appliedWidth;
        private int _appliedHeight;
        private int _fontHeight;
        private int _scale;
        private int _fontIndex;

        public ChartFBIRecord(
            BiffRecord record )
            : base(record)
        {
            // Offsets step by two from 0 to 8, so the reads cover the first ten bytes of the
            // record data. Each value is kept as read, with no unit conversion or range check.
            _appliedWidth = IntegerHelper.getInt2(Record.Data);
            _appliedHeight = IntegerHelper.getInt2(Record.Data, 2);
            _fontHeight = IntegerHelper.getInt2(Record.Data, 4);
            _scale = IntegerHelper.getInt2(Record.Data, 6);
            _fontIndex = IntegerHelper.getInt2(Record.Data, 8);
        }

        public int AppliedWidth { get { return _appliedWidth; } }
        public int AppliedHeight { get { return _appliedHeight; } }
        public int FontHeight { get { return _fontHeight; } }
        public int Scale { get { return _scale; } }
        public int FontIndex { get { return _fontIndex; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Font Basis Record");
                info.AppendLine("  Applied Width = " + _appliedWidth);
                info.AppendLine("  Applied Height = " + _appliedHeight);
                info.AppendLine("  Font Height = " + _fontHeight);
                info.AppendLine("  Scale = " + _scale);
                info.AppendLine("  Font Index = " + _fontIndex);
                return info.ToString();
            }
        }
    }
}
