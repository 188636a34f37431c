/*
 * Decodes a window settings record whose layout depends on the format version: the first ten bytes
 * (option word, first visible row and column, grid colour) are read for every version, and the two
 * zoom values plus the page-break-mode flag only when isBiff8 is true. The low byte of the option
 * word holds display flags and the high byte holds frozen, selection and display state.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// Reads the BIFF WINDOW2 record.
    /// </summary>
    internal class BiffWindow2Record : BiffBaseRecord
    {
        // Variables

        private bool _selected;
        private bool _showGridLines;
        private bool _displayZeroValues;
        private bool _frozenPanes;
        private bool _showFormulas;
        private bool _showOutlineSymbols;
        private bool _showSheetHeaders;

        private int _topRowVisible;
        private int _leftColumnVisible;

        private int _scalePageBreakPreview;
        private int _scaleNormal;

        /// <summary>
        /// The -1 initializer is always replaced, because the constructor reads a 4-byte value from
        /// offset 6 regardless of version.
        /// </summary>
        private int _defaultGridColour = -1;

        private bool _defaultHeader;

        private bool _isArabic;

        private bool _isSheetCurrentlyDisplayed;

        private bool _wasSavedInPageBreakMode;

        private bool _frozenNoSplit;

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        /// <param name="isBiff8">Is this Biff8 or not</param>
        public BiffWindow2Record(BiffRecord record, bool isBiff8) : base(record)
        {
            int grbit = IntegerHelper.getInt2(Record.Data);
            _topRowVisible = IntegerHelper.getInt2(Record.Data, 2);
            _leftColumnVisible = IntegerHelper.getInt2(Record.Data, 4);

            _defaultGridColour = IntegerHelper.getInt4(Record.Data, 6);

            // Without BIFF8 these offsets are not read, so both zoom values stay 0 and
            // WasSavedInPageBreakMode stays false.
            if (isBiff8)
            {
                _scalePageBreakPreview = IntegerHelper.getInt2(Record.Data, 10);
                _scaleNormal = IntegerHelper.getInt2(Record.Data, 12);
            }

            // A set bit 0 sets ShowFormulas to true.
            _showFormulas = ((grbit & 0x1) != 0);
            _showGridLines = ((grbit & 0x2) != 0);
            _showSheetHeaders = ((grbit & 0x4) != 0);
            _frozenPanes = ((grbit & 0x8) != 0);
            _displayZeroValues = ((grbit & 0x10) != 0);
            _defaultHeader = ((grbit & 0x20) != 0);
            _isArabic = ((grbit & 0x40) != 0);
            _showOutlineSymbols = ((grbit & 0x80) != 0);

            // Shifting right by 8 moves the high byte down, so the tests below use masks 0x1 to
            // 0x8 for original bits 8 to 11.
            grbit >>= 8;
            // Example: option word 0x0609 shifted gives 0x06, so frozen-no-split is false (bit 8
            // clear), selected true (bit 9) and currently displayed true (bit 10); the low byte
            // 0x09 already set ShowFormulas and FrozenPanes.
            _frozenNoSplit = ((grbit & 0x1) == 1);
            _selected = ((grbit & 0x2) != 0);
            _isSheetCurrentlyDisplayed = ((grbit & 0x4) != 0);

            if (isBiff8)
            {
                _wasSavedInPageBreakMode = ((grbit & 0x8) != 0);
            }
        }

        public bool WasSavedInPageBreakMode
        {
            get { return _wasSavedInPageBreakMode; }
        }

        public bool IsSheetCurrentlyDisplayed
        {
            get { return _isSheetCurrentlyDisplayed; }
        }

        public bool FrozenNoSplit
        {
            get { return _frozenNoSplit; }
        }

        public bool IsArabic
        {
            get { return _isArabic; }
        }

        public bool DefaultHeader
        {
            get { return _defaultHeader; }
        }

        public int ScalePageBreakPreview
        {
            get { return _scalePageBreakPreview; }
        }

        public int ScaleNormal
        {
            get { return _scaleNormal; }
        }

        public int TopRowVisible
        {
            get { return _topRowVisible; }
        }

        public int LeftColumnVisible
        {
            get { return _leftColumnVisible; }
        }

        public bool Selected
        {
            get { return _selected; }
        }

        public bool ShowGridLines
        {
            get { return _showGridLines; }
        }

        /// <summary>
        /// Returns the zero-value display flag taken from bit 4 (0x10) of the option word.
        /// </summary>
        public bool DisplayZeroRows
        {
            get { return _displayZeroValues; }
        }

        /// <summary>
        /// Mirrors bit 3 of the option word; FrozenNoSplit comes separately from bit 8.
        /// </summary>
        public bool FrozenPanes
        {
            get { return _frozenPanes; }
        }

        public int DefaultGridColour
        {
            get { return _defaultGridColour; }
        }

        public bool ShowFormulas
        {
            get { return _showFormulas; }
        }

        public bool ShowOutlineSymbols
        {
            get { return _showOutlineSymbols; }
        }

        public bool ShowSheetHeaders
        {
            get { return _showSheetHeaders; }
        }
    }
}
