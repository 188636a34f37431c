/*
 * Splits one 16-bit option word at offset 0 into six sheet flags; the low byte supplies five of
 * them and bit 8 supplies the fit-to-pages flag.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffWorkspaceInformationRecord : BiffBaseRecord
    {
        // Variables
        private bool _fitToPages;
        private bool _showAutoBreaks;
        private bool _isDialogSheet;
        private bool _applyAutoStylesToAnOutline;
        private bool _isRowSumsBelow;
        private bool _isColumnSumsRight;

        // Constructors
        
        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffWorkspaceInformationRecord(BiffRecord record) : base (record)
        {
            int grbit = IntegerHelper.getInt2(Record.Data);
            _showAutoBreaks = ((grbit & 0x1) == 1);
            _isDialogSheet = ((grbit & 0x10) != 0);
            // Equivalent to testing the bit for non-zero; bits 1 to 3 of the low byte are not
            // read.
            _applyAutoStylesToAnOutline = !((grbit & 0x20) == 0);
            _isRowSumsBelow = ((grbit & 0x40) != 0);
            _isColumnSumsRight = ((grbit & 0x80) != 0);
            // After the shift, mask 0x01 tests original bit 8. Example: 0x01C1 gives
            // show-auto-breaks, row-sums-below, column-sums-right and fit-to-pages true, with
            // dialog sheet and auto styles false.
            grbit >>= 8;
            _fitToPages = ((grbit & 0x01) == 1);
        }

        // Properties

        public bool FitToPages
        {
            get { return _fitToPages; }
        }

        public bool ShowAutoBreaks
        {
            get { return _showAutoBreaks; }
        }

        public bool IsDialogSheet
        {
            get { return _isDialogSheet; }
        }

        public bool ApplyAutoStylesToAnOutline
        {
            get { return _applyAutoStylesToAnOutline; }
        }

        public bool IsRowSumsBelow
        {
            get { return _isRowSumsBelow; }
        }

        public bool IsColumnSumsRight
        {
            get { return _isColumnSumsRight; }
        }
    }
}
