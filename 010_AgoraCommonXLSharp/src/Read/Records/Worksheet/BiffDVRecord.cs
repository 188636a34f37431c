/*
 * Parses a data validation record into its four prompt and error strings and one cell range. The
 * constructor walks the payload with a running offset: the options, four strings, two
 * length-prefixed formula blocks that are skipped, then the row and column bounds.
 * RecordInformation formats the strings and range for display.
 */
using System;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffDVRecord : BiffBaseRecord
    {
        string _inputTitle;
        string _errorTitle;
        string _inputMessage;
        string _errorMessage;
        int _options;
        int _row1, _row2, _col1, _col2;

        public BiffDVRecord(BiffRecord record) : base(record)
        {
            //See page section 2.4.82
            _options = IntegerHelper.getInt4(record.Data);
            
            // Each string is read at the current offset, and the offset then moves by the length
            // getString reports plus 3 bytes. The four strings must therefore be read in exactly
            // this order.
            int offset = 4;
            int length = 0;

            _inputTitle = StringHelper.getString(record.Data, offset, ref length);
            offset += length + 3;
            _errorTitle = StringHelper.getString(record.Data, offset, ref length);
            offset += length + 3;
            _inputMessage = StringHelper.getString(record.Data, offset, ref length);
            offset += length + 3;
            _errorMessage = StringHelper.getString(record.Data, offset, ref length);
            offset += length + 3;
            // Each formula block starts with a two-byte length. The offset skips 4 bytes for the
            // block header plus that many formula bytes, and the formula itself is not kept.
            int tokenLength = IntegerHelper.getInt2(Record.Data, offset);
            offset += 4;
            offset += tokenLength;

            tokenLength = IntegerHelper.getInt2(Record.Data, offset);
            offset += 4;
            offset += tokenLength;

            // Two more bytes are skipped before the range, and only a single set of row and column
            // bounds is read.
            offset += 2;

            _row1 = IntegerHelper.getInt2(Record.Data, offset);
            offset += 2;

            _row2 = IntegerHelper.getInt2(Record.Data, offset);
            offset += 2;

            _col1 = IntegerHelper.getInt2(Record.Data, offset);
            offset += 2;

            _col2 = IntegerHelper.getInt2(Record.Data, offset);
            offset += 2;
        }

        public int Row1
        {
            get { return _row1; }
        }

        public int Row2
        {
            get { return _row2; }
        }

        public int Column1
        {
            get { return _col1; }
        }

        public int Column2
        {
            get { return _col2; }
        }

        public string ErrorMessage
        {
            get { return _errorMessage; }
        }

        public string ErrorTitle
        {
            get { return _errorTitle; }
        }

        public string InputMessage
        {
            get { return _inputMessage; }
        }

        public string InputTitle
        {
            get { return _inputTitle; }
        }

        public override string RecordInformation
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Input Title - " + _inputTitle);
                sb.AppendLine("Error Title - " + _errorTitle);
                sb.AppendLine("Input Message - " + _inputMessage);
                sb.AppendLine("Error Message - " + _errorMessage);
                // Stored rows and columns are zero-based, so both are shifted up by one before the
                // cell references are built.
                sb.AppendLine("Cell - " + Agora.Common.ExcelNumberFormat.ExcelFunctions.ResolveColumnName(_col1 + 1) + (_row1 + 1) + " to " + Agora.Common.ExcelNumberFormat.ExcelFunctions.ResolveColumnName(_col2 + 1) + (_row2 + 1));
                // Embedded NUL characters carried in the parsed strings are removed from the
                // output.
                return sb.ToString().Replace("\0","");
            }
        }
    }
}
