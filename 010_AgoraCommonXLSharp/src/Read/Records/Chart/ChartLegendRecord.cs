/*
 * Decodes a chart legend record: four four-byte values for position and size, one byte each for
 * legend type and spacing, then a two-byte flag word split into six booleans. Everything is parsed
 * in the constructor, so the read-only properties and the RecordInformation summary work only from
 * the stored fields. The fixed offsets 0, 4, 8, 12, 16, 17 and 18 mean the record data must reach
 * at least twenty bytes.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartLegendRecord : BiffBaseRecord
    {
        private int _x;
        private int _y;
        private int _width;
        private int _height;
        private bool _isAutoPosition;
        private bool _isAutoSeries;
        private bool _isAutoPosX;
        private bool _isAutoPosY;
        private bool _isVertical;
        private bool _isDataTable;
        private XLChartLegendTypes _type;
        private XLChartLegendSpacing _spacing;

        public ChartLegendRecord(
            BiffRecord record )
            : base(record)
        {
            // X, Y, Width and Height use four-byte reads at consecutive offsets, unlike the
            // two-byte reads used for most other values here. No unit conversion is applied.
            _x = IntegerHelper.getInt4(Record.Data);
            _y = IntegerHelper.getInt4(Record.Data, 4);
            _width = IntegerHelper.getInt4(Record.Data, 8);
            _height = IntegerHelper.getInt4(Record.Data, 12);
            // Type and spacing are single raw bytes, not two-byte words, so each holds 0 to 255
            // before the enum cast. The cast does not check for named members.
            _type = (XLChartLegendTypes)Record.Data[16];
            _spacing = (XLChartLegendSpacing)Record.Data[17];
            // The flag bits are 0x01 auto position, 0x02 auto series, 0x04 auto X, 0x08 auto Y,
            // 0x10 vertical and 0x20 data table. For example, flags 0x0013 set auto position, auto
            // series and vertical.
            int flags = IntegerHelper.getInt2(Record.Data, 18);
            _isAutoPosition = (flags & 1) != 0;
            _isAutoPosX = (flags & 4) != 0;
            _isAutoPosY = (flags & 8) != 0;
            _isAutoSeries = (flags & 2) != 0;
            _isDataTable = (flags & 0x20) != 0;
            _isVertical = (flags & 0x10) != 0;
        }
        public XLChartLegendSpacing Spacing { get { return _spacing; } }
        public XLChartLegendTypes Type { get { return _type; } }
        public int X { get { return _x; } }
        public int Y { get { return _y; } }
        public int Width { get { return _width; } }
        public int Height { get { return _height; } }
        public bool IsAutoPosition { get { return _isAutoPosition; } }
        public bool IsAutoPosX { get { return _isAutoPosX; } }
        public bool IsAutoPosY { get { return _isAutoPosY; } }
        public bool IsAutoSeries { get { return _isAutoSeries; } }
        public bool IsDataTable { get { return _isDataTable; } }
        public bool IsVertical { get { return _isVertical; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Legend Record");
                info.AppendLine("  X = " + _x);
                info.AppendLine("  Y = " + _y);
                info.AppendLine("  Width = " + _width);
                info.AppendLine("  Height = " + _height);
                info.AppendLine("  Type = " + _type);
                info.AppendLine("  Spacing = " + _spacing);
                info.AppendLine("  Is Auto Position = " + _isAutoPosition);
                info.AppendLine("  Is Auto Pos X = " + _isAutoPosX);
                info.AppendLine("  Is Auto Pos Y = " + _isAutoPosY);
                info.AppendLine("  Is Auto Series = " + _isAutoSeries);
                info.AppendLine("  Is Data Table = " + _isDataTable);
                info.AppendLine("  Is Vertical = " + _isVertical);

                return info.ToString();
            }
        }

        private enum Flags
        {
            AutoPosition = 0x0001,
            AutoSeries = 0x0002,
            AutoPosX = 0x0004,
            AutoPosY = 0x0008,
            Vertical = 0x0010,
            WasDataTable = 0x0020
        }
    }
}
