/*
 * Decodes a chart picture-format record: a two-byte type, a two-byte format, a flag word, and a
 * double scaling factor read from offset 6. The flag word feeds five booleans, and one of them
 * compares the whole low byte instead of testing a single bit. Values are set once in the
 * constructor and read back by the properties and RecordInformation.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartPicFRecord : BiffBaseRecord
    {
        /// <summary>
        /// The constructor's reads replace both initializers.
        /// </summary>
        private XLChartPictTypes _type = XLChartPictTypes.Stretched;
        private XLChartPictFormats _format = XLChartPictFormats.WindowsMetaFile;
        private double _scaling;
        private bool _isWindows;
        private bool _isFormattingOnly;
        private bool _isAttachedTopAndBottom;
        private bool _isAttachedBackAndFront;
        private bool _isAttachedSide;

        public ChartPicFRecord(
            BiffRecord record )
            : base(record)
        {
            _type = (XLChartPictTypes)IntegerHelper.getInt2(Record.Data);
            _format = (XLChartPictFormats)IntegerHelper.getInt2(Record.Data, 2);
            int flags = IntegerHelper.getInt2(Record.Data, 4);
            // IsWindows needs the low byte to equal exactly 1, while the other flags test single
            // bits, so the two kinds of test overlap. Flags 0x0001 set IsWindows and
            // IsFormattingOnly. Flags 0x0003 set IsFormattingOnly and IsAttachedTopAndBottom but
            // leave IsWindows false.
            _isWindows = (flags & 0xFF) == 0x01;
            _isFormattingOnly = (flags & 1) != 0;
            _isAttachedTopAndBottom = (flags & 2) != 0;
            _isAttachedBackAndFront = (flags & 4) != 0;
            _isAttachedSide = (flags & 8) != 0;
            // The scaling value starts right after the flag word, at offset 6.
            _scaling = DoubleHelper.GetDouble(Record.Data, 6);
        }
        public double Scaling { get { return _scaling; } }
        public XLChartPictTypes Type { get { return _type; } }
        public XLChartPictFormats Format { get { return _format; } }
        public bool IsFormattingOnly { get { return _isFormattingOnly; } }
        public bool IsAttachedBackAndFront { get { return _isAttachedBackAndFront; } }
        public bool IsAttachedTopAndBottom { get { return _isAttachedTopAndBottom; } }
        public bool IsAttachedSide { get { return _isAttachedSide; } }
        public bool IsWindows { get { return _isWindows; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Picture Format Record");
                info.AppendLine("  Type = " + _type);
                info.AppendLine("  Format = " + _format);
                info.AppendLine("  Scaling = " + _scaling);
                info.AppendLine("  Is Windows = " + _isWindows);
                info.AppendLine("  Is Attached Side = " + _isAttachedSide);
                info.AppendLine("  Is Attached Back And Front = " + _isAttachedBackAndFront);
                info.AppendLine("  Is Attached Top And Bottom = " + _isAttachedTopAndBottom);
                info.AppendLine("  Is Formatting Only = " + _isFormattingOnly);
                    
                return info.ToString();
            }
        }

        private enum Flags
        {
            Environment = 0x00FF,
            FormattingOnly = 0x0001,
            TopBottom = 0x0002,
            BackFront = 0x0004,
            Side = 0x0008
        }
    }
}
