/*
 * Decodes a chart data-format record laid out as four consecutive two-byte words: point number,
 * series index, series number, then a flag word. Only bit 0 of the flag word is kept. Values are
 * read once in the constructor and exposed through read-only properties and a text summary.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartDataFormatRecord : BiffBaseRecord
    {
        private int _pointNumber;
        private int _seriesIndex;
        private int _seriesNumber;
        private bool _isXL4AutoFormatting;

        public ChartDataFormatRecord(
            BiffRecord record )
            : base(record)
        {
            // The reads sit at offsets 0, 2, 4 and 6 and reach byte 7, so the record data needs at
            // least eight bytes.
            _pointNumber = IntegerHelper.getInt2(Record.Data);
            _seriesIndex = IntegerHelper.getInt2(Record.Data, 2);
            _seriesNumber = IntegerHelper.getInt2(Record.Data, 4);
            int flags = IntegerHelper.getInt2(Record.Data, 6);
            // Only the lowest bit matters here, so flags 0x0003 still give true and the second bit
            // is dropped.
            _isXL4AutoFormatting = (flags & 1) != 0;
        }
        public int SeriesNumber { get { return _seriesNumber; } }
        public int SeriesIndex { get { return _seriesIndex; } }
        public int PointNumber { get { return _pointNumber; } }
        public bool IsXL4AutoFormatting { get { return _isXL4AutoFormatting; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Data Format Record");
                info.AppendLine("  Point Number = " + _pointNumber);
                info.AppendLine("  Series Index = " + _seriesIndex);
                info.AppendLine("  Series Number = " + _seriesNumber);
                info.AppendLine("  Is XL 4 Auto Format = " + _isXL4AutoFormatting);
                return info.ToString();
            }
        }
    }
}
