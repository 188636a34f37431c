/*
 * Decodes a chart pie record: a two-byte start angle and a two-byte donut size. Only when the
 * caller passes isBiff8 does it also read a flag word for shadow and leader lines. The constructor
 * sets all fields once, and the properties and summary return them.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartPieRecord : BiffBaseRecord
    {
        private int _angleStart;
        private int _donutSize;
        private bool _hasShadow;
        private bool _showLeaderLines;

        public ChartPieRecord(
            BiffRecord record, bool isBiff8 )
            : base(record)
        {
            _angleStart = IntegerHelper.getInt2(Record.Data);
            _donutSize = IntegerHelper.getInt2(Record.Data, 2);
            // Without BIFF8 the flag word at offset 4 is never read and both booleans stay false,
            // so only four bytes are needed. With BIFF8, flags 0x0002 show leader lines without a
            // shadow.
            if (isBiff8)
            {
                int flags = IntegerHelper.getInt2(Record.Data, 4);
                _hasShadow = (flags & 1) != 0;
                _showLeaderLines = (flags & 2) != 0;
            }
        }
        public int AngleStart { get { return _angleStart; } }
        public int DonutSize { get { return _donutSize; } }
        public bool ShowLeaderLines { get { return _showLeaderLines; } }
        public bool HasShadow { get { return _hasShadow; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Pie Record");
                info.AppendLine("  Angle Start = " + _angleStart);
                info.AppendLine("  Donut Size = " + _donutSize);
                info.AppendLine("  Has Shadow = " + _hasShadow);
                info.AppendLine("  Show Leader Lines = " + _showLeaderLines);
                    
                return info.ToString();
            }
        }

        private enum Flags
        {
            HasShadow = 0x0001,
            ShowLeaderLines = 0x0002
        }
    }
}
