/*
 * Decodes a fixed-layout page setup record: eight 16-bit values and two 8-byte doubles are read at
 * set offsets, and one 16-bit option word is split into print flags and orientation. All decoding
 * happens in the constructor; the properties only return the stored values.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// 
    /// This record stores the page setup settings used for the sheet in print.
    /// 
    /// </summary>
    internal class BiffSetupRecord : BiffBaseRecord
    {
        // Variables
        
        private XLPrintOrienation _orientation;
        private double _headerMargin;
        private double _footerMargin;
        /// <summary>
        /// Paper size, scale factor, page start and fit width and height are raw 16-bit values from
        /// offsets 0 to 8, stored without range checks or translation.
        /// </summary>
        private int _paperSize;
        private int _scaleFactor;
        private int _pageStart;
        private int _fitWidth;
        private int _fitHeight;
        private int _horizontalPrintRes;
        private int _verticalPrintRes;
        private int _copies;

        private bool _printBlackAndWhite;
        private bool _printDraft;
        private bool _printNotes;
        private bool _printUsePage;
        /// <summary>
        /// The true initializer never survives construction, because the constructor always
        /// overwrites this field from bit 0 of the option word.
        /// </summary>
        private bool _printOverThenDown = true;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffSetupRecord(BiffRecord record) : base(record)
        {
            _paperSize = IntegerHelper.getInt2(Record.Data);
            _scaleFactor = IntegerHelper.getInt2(Record.Data, 2);
            _pageStart = IntegerHelper.getInt2(Record.Data, 4);
            _fitWidth = IntegerHelper.getInt2(Record.Data, 6);
            _fitHeight = IntegerHelper.getInt2(Record.Data, 8);
            // The option word at offset 10 sits between the fit values and the resolutions; it is
            // kept local and only its individual bits are stored below.
            int grbit = IntegerHelper.getInt2(Record.Data, 10);
            _horizontalPrintRes = IntegerHelper.getInt2(Record.Data, 12);
            _verticalPrintRes = IntegerHelper.getInt2(Record.Data, 14);
            // Margins are 8-byte doubles, so the header margin spans offsets 16 to 23 and the
            // footer margin 24 to 31, which puts the copy count at offset 32.
            _headerMargin = DoubleHelper.GetDouble(Record.Data, 16);
            _footerMargin = DoubleHelper.GetDouble(Record.Data, 24);
            _copies = IntegerHelper.getInt2(Record.Data, 32);
            // Example: an option word of 0x0083 gives over-then-down true (bit 0), portrait (bit
            // 1), no black-and-white, draft or notes (bits 3 to 5 clear) and use-page true (bit
            // 7).
            _printOverThenDown = (grbit & 0x1) == 1;
            // Bit 1 set means portrait and clear means landscape.
            _orientation = (grbit & 0x02) != 0 ? XLPrintOrienation.Portrait : XLPrintOrienation.Landscape;
            _printBlackAndWhite = (grbit & 0x08) != 0;
            _printDraft = (grbit & 0x10) != 0;
            _printNotes = (grbit & 0x20) != 0;
            // Bit 2 (0x04) and bit 6 (0x40) of the option word are not read into any field.
            _printUsePage = (grbit & 0x80) != 0;
        }

        // Properties

        public bool PrintOverThenDown
        {
            get { return _printOverThenDown; }
        }

        public bool PrintBlackAndWhite
        {
            get { return _printBlackAndWhite; }
        }

        public bool PrintDraft
        {
            get { return _printDraft; }
        }

        public bool PrintNotes
        {
            get { return _printNotes; }
        }

        public bool PrintUsePage
        {
            get { return _printUsePage; }
        }

        public XLPrintOrienation Orientation
        {
            get { return _orientation; }
        }

        public double FooterMargin
        {
            get { return _footerMargin; }
        }

        public double HeaderMargin
        {
            get { return _headerMargin; }
        }

        public int Copies
        {
            get { return _copies; }
        }

        public int VerticalPrintResolution
        {
            get { return _verticalPrintRes; }
        }

        public int HorizontalPrintResolution
        {
            get { return _horizontalPrintRes; }
        }

        public int FitHeight
        {
            get { return _fitHeight; }
        }

        public int FitWidth
        {
            get { return _fitWidth; }
        }

        public int PageStart
        {
            get { return _pageStart; }
        }

        public int ScaleFactor
        {
            get { return _scaleFactor; }
        }

        public int PaperSize
        {
            get { return _paperSize; }
        }
    }
}
