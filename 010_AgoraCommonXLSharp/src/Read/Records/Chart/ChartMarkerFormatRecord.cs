/*
 * Decodes a chart marker-format record: two four-byte colours, a two-byte marker type and a flag
 * word. When the caller passes isBiff8, it also reads two colour indexes and a line size. Both
 * colours go through the same byte swap, and the flag word yields three booleans. The constructor
 * reads every value, and the properties and RecordInformation return them unchanged, including the
 * BIFF8-only fields.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.XLCharting.Formats;
using System.Drawing;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartMarkerFormatRecord : BiffBaseRecord
    {
        private Color _foregroundColour = Color.Empty;
        private Color _backgroundColour = Color.Empty;
        private XLChartMarkerFormatTypes _type;
        private int _foregroundColourIndex;
        private int _backgroundColourIndex;
        private int _lineSize;
        private bool _isAuto;
        private bool _isBackgroundNone;
        private bool _isForegroundNone;
    
        public ChartMarkerFormatRecord(BiffRecord record, bool isBiff8 )
            : base(record)
        {
            // Each colour is read with the low byte treated as red, then rebuilt with red and blue
            // swapped and alpha forced to 255. For example, 0x00FF0000 at offset 0 gives an opaque
            // blue foreground.
            _foregroundColour = Color.FromArgb(IntegerHelper.getInt4(Record.Data));
            _foregroundColour = Color.FromArgb(_foregroundColour.B, _foregroundColour.G, _foregroundColour.R);
            _backgroundColour = Color.FromArgb(IntegerHelper.getInt4(Record.Data, 4));
            _backgroundColour = Color.FromArgb(_backgroundColour.B, _backgroundColour.G, _backgroundColour.R);
            _type = (XLChartMarkerFormatTypes)IntegerHelper.getInt2(Record.Data, 8);
            // The flags are read as two bytes at offset 10. Only bits 0, 4 and 5 are kept.
            int flags = IntegerHelper.getInt2(Record.Data, 10);
            // Bit 0x10 sets IsBackgroundNone and bit 0x20 sets IsForegroundNone. Flags 0x0031 set
            // all three booleans, while 0x0006 set none.
            _isAuto = (flags & 1) != 0;
            _isBackgroundNone = (flags & 0x10) != 0;
            _isForegroundNone = (flags & 0x20) != 0;
            // Without BIFF8 the two indexes and the line size stay 0 and the reads at offsets 12
            // to 17 are skipped. Data that isn't BIFF8 is therefore not read past byte 11.
            if (isBiff8)
            {
                _foregroundColourIndex = IntegerHelper.getInt2(Record.Data, 12);
                _backgroundColourIndex = IntegerHelper.getInt2(Record.Data, 14);
                _lineSize = IntegerHelper.getInt2(Record.Data, 16);
            }
        }
        public Color BackgroundColour { get { return _backgroundColour; } }
        public Color ForegroundColour { get { return _foregroundColour; } }
        public XLChartMarkerFormatTypes Type { get { return _type; } }
        public bool IsForegroundNone { get { return _isForegroundNone; } }
        public bool IsBackgroundNone { get { return _isBackgroundNone; } }
        public bool IsAuto { get { return _isAuto; } }
        public int BackgroundColourIndex { get { return _backgroundColourIndex; } }
        public int ForegroundColourIndex { get { return _foregroundColourIndex; } }
        public int LineSize { get { return _lineSize; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Marker Format Record");
                info.AppendLine("  Foreground Colour = " + _foregroundColour.ToString());
                info.AppendLine("  Background Colour = " + _backgroundColour.ToString());
                info.AppendLine("  Marker Type = " + _type);
                info.AppendLine("  Is Auto = " + _isAuto);
                info.AppendLine("  Is Background None = " + _isBackgroundNone);
                info.AppendLine("  Is Foreground None = " + _isForegroundNone);
                info.AppendLine("  Foreground Colour Index = " + _foregroundColourIndex);
                info.AppendLine("  Background Colour Index = " + _backgroundColourIndex);
                info.AppendLine("  Line Size = " + _lineSize);
                    
                return info.ToString();
            }
        }

        private enum Flags
        {
            Auto = 0x0001,
            NotShowInt = 0x0010,
            NotShowBrd = 0x0020 
        }
    }
}
