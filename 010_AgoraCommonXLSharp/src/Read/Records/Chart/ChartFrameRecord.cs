/*
 * Decodes a chart frame record: a two-byte frame type at the start of the data, then a two-byte
 * flag word whose two low bits give auto-size and auto-position. The constructor fills the fields
 * once, and the properties and RecordInformation only read them back.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartFrameRecord : BiffBaseRecord
    {
        private XLChartFrameTypes _type;
        private bool _isAutoSize;
        private bool _isAutoPosition;

        public ChartFrameRecord(
            BiffRecord record )
            : base(record)
        {
            // The cast keeps any value, named or not, so an unknown frame type passes through
            // unchanged.
            _type = (XLChartFrameTypes)IntegerHelper.getInt2(Record.Data);
            int flags = IntegerHelper.getInt2(Record.Data, 2);
            // Bit 1 is auto-position and bit 0 is auto-size, so flags 0x0002 give IsAutoPosition
            // true and IsAutoSize false.
            _isAutoPosition = (flags & 2) != 0;
            _isAutoSize = (flags & 1) != 0;
        }

        public XLChartFrameTypes Type { get { return _type; } }
        public bool IsAutoSize { get { return _isAutoSize; } }
        public bool IsAutoPosition { get { return _isAutoPosition; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Frame Record");
                info.AppendLine("  Type =  " + _type);
                info.AppendLine("  Is Auto Size = " + _isAutoSize);
                info.AppendLine("  Is Auto Position = " + _isAutoPosition);
                return info.ToString();
            }
        }

        private enum Flags
        {
            AutoSize = 0x0001,
            AutoPosition = 0x0002
        }
    }
}
