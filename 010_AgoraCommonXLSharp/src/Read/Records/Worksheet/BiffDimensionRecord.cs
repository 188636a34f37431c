/*
 * Reads the first and last row and column bounds of a worksheet and exposes them through
 * properties and ToString. The field widths are chosen by the caller's BIFF8 flag.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffDimensionRecord : BiffBaseRecord
    {

        private int _firstRow;
        private int _lastRow;
        private int _firstColumn;
        private int _lastColumn;


        public BiffDimensionRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            // BIFF8 stores rows as four-byte values at offsets 0 and 4 and columns as two-byte
            // values at offsets 8 and 10, so the data needs at least 12 bytes.
            if (isBiff8)
            {
                _firstRow = IntegerHelper.getInt4(Record.Data);
                _lastRow = IntegerHelper.getInt4(Record.Data,4);
                _firstColumn = IntegerHelper.getInt2(Record.Data,8);
                _lastColumn = IntegerHelper.getInt2(Record.Data, 10);
            }
            else
            {
                // Earlier formats store all four bounds as two-byte values at offsets 0, 2, 4 and
                // 6.
                _firstRow = IntegerHelper.getInt2(Record.Data);
                _lastRow = IntegerHelper.getInt2(Record.Data, 2);
                _firstColumn = IntegerHelper.getInt2(Record.Data, 4);
                _lastColumn = IntegerHelper.getInt2(Record.Data, 6);
            }
        }

        /// <summary>
        /// Gets the last row in tthe worksheet.
        /// </summary>
        public int LastRow
        {
            get
            {
                return _lastRow;
            }
        }

        /// <summary>
        /// Gets the last column in tthe worksheet.
        /// </summary>
        public int LastColumn
        {
            get
            {
                return _lastColumn;
            }
        }

        /// <summary>
        /// Gets the first row in tthe worksheet.
        /// </summary>
        public int FirstRow
        {
            get
            {
                return _firstRow;
            }
        }

        /// <summary>
        /// Gets the first column in tthe worksheet.
        /// </summary>
        public int FirstColumn
        {
            get
            {
                return _firstColumn;
            }
        }

        public override string ToString()
        {
            // Values print exactly as read. For example, rows 0 to 10 and columns 0 to 5 give "
            // Rows{0-10} Cols{0-5}" after the base text.
            return base.ToString() + " Rows{" + _firstRow + "-" + _lastRow +
                                        "} Cols{" + _firstColumn + "-" + _lastColumn + "}";
        }

    }
}
