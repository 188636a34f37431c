/*
 * Reads two settings from a chart format record, a varied flag and a z-order value. It exposes
 * them as properties and as a two-line text summary.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartFormatRecord : BiffBaseRecord
    {
        private bool _isVaried;
        private int _zOrder;

        public ChartFormatRecord(
            BiffRecord record )
            : base(record)
        {
            // Parsing starts at offset 16, so the first sixteen bytes are skipped. Only bit 0 of
            // the flag word at 16 is used, and the z-order follows in the two bytes at 18.
            int flags = IntegerHelper.getInt2(Record.Data, 16);
            _isVaried = (flags & 1) != 0;
            _zOrder = IntegerHelper.getInt2(Record.Data, 18);
        }
        public bool IsVaried { get { return _isVaried; } }
        public int ZOrder { get { return _zOrder; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Format Record");
                info.AppendLine("  Is Varied = " + _isVaried);
                info.AppendLine("  ZOrder = " + _zOrder);

                return info.ToString();
            }
        }
    }
}
