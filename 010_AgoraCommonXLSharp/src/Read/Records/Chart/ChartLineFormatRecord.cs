/*
 * Decodes a chart line-format record: a four-byte colour, two-byte pattern and weight, a flag
 * word, and a two-byte colour index for BIFF8 input only. The caller states the format through
 * isBiff8, which decides whether offset 10 is read at all. The constructor sets the fields once,
 * and the properties and RecordInformation read them back.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.XLCharting.Formats;
using System.Drawing;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartLineFormatRecord : BiffBaseRecord
    {
        private Color _colour = Color.Empty;
        private XLChartLineFormatPatterns _pattern;
        private XLChartLineFormatWeights _weight;
        private int _indexToColour;
        private bool _isAuto;
        private bool _drawTick;

        public ChartLineFormatRecord(
            BiffRecord record, bool isBiff8 )
            : base(record)
        {
            // The code treats the low byte as red, whereas Color.FromArgb(int) takes it as blue.
            // The second step therefore swaps red and blue, and the three-argument overload makes
            // alpha 255. For example, 0x000000FF becomes opaque red.
            _colour = Color.FromArgb(IntegerHelper.getInt4(Record.Data));
            _colour = Color.FromArgb(_colour.B, _colour.G, _colour.R);
            _pattern = (XLChartLineFormatPatterns)IntegerHelper.getInt2(Record.Data, 4);
            _weight = (XLChartLineFormatWeights)IntegerHelper.getInt2(Record.Data, 6);
            int flags = IntegerHelper.getInt2(Record.Data, 8);
            _isAuto = (flags & 1) != 0;
            _drawTick = (flags & 4) != 0;
            // When isBiff8 is false the index stays 0, so callers cannot tell a missing index from
            // index 0.
            if (isBiff8)
                _indexToColour = IntegerHelper.getInt2(Record.Data, 10);
        }

        public Color Colour { get { return _colour; } }
        public XLChartLineFormatPatterns Pattern { get { return _pattern; } }
        public XLChartLineFormatWeights Weight { get { return _weight; } }
        public int IndexToColour { get { return _indexToColour; } }
        public bool IsAuto { get { return _isAuto; } }
        public bool DrawTick { get { return _drawTick; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Line Format Record");
                info.AppendLine("  Colour = " + _colour.ToString());
                info.AppendLine("  Pattern = " + _pattern);
                info.AppendLine("  Weight = " + _weight);
                info.AppendLine("  Index To Colour = " + _indexToColour);
                info.AppendLine("  Is Auto = " + _isAuto);
                info.AppendLine("  Is Draw Tick = " + _drawTick);
                    
                return info.ToString();
            }
        }

        private enum Flags
        {
            Auto = 0x0001,
            DrawTick = 0x0004
        }
    }
}
