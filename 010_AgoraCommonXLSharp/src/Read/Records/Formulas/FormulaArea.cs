/*
 * Decodes an 8-byte area reference token and, when formula text is built, pushes it as a
 * first:last cell range.
 */
using Agora.Common.XLSharp.Helpers;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaArea : FormulaBase
    {
        private int _firstRow = 0;
        private int _lastRow = 0;
        private int _firstColumn = 0;
        private int _lastColumn = 0;

        private bool _isFirstRowRelative = false;
        private bool _isLastRowRelative = false;

        private bool _isFirstColumnRelative = false;
        private bool _isLastColumnRelative = false;

        public FormulaArea(byte[] data, int offset, XLFormulas type)
            : base(data, type, offset, 8)
        {
            // First row is at Offset and last row at Offset+2, followed by one 16-bit word per
            // column at +4 and +6. The lowercase offset used on some lines holds the same value,
            // since the base stores it unchanged.
            _firstRow = IntegerHelper.getInt2(Data, Offset);
            _lastRow = IntegerHelper.getInt2(Data, Offset + 2);
            int temp2 = IntegerHelper.getInt2(Data, offset + 4);

            // The low 8 bits give the column index; bit 0x4000 flags the column as relative and
            // bit 0x8000 the row.
            _firstColumn = (temp2 & 0xFF);
            _isFirstColumnRelative = ((temp2 & 0x4000) != 0);
            _isFirstRowRelative = ((temp2 & 0x8000) != 0);

            temp2 = IntegerHelper.getInt2(Data, Offset + 6);

            _lastColumn = (temp2 & 0xFF);
            _isLastColumnRelative = ((temp2 & 0x4000) != 0);
            _isLastRowRelative = ((temp2 & 0x8000) != 0);
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            // The method adds relRow and relColumn, wraps the result into 256 columns and 65536
            // rows, then makes it 1-based. For example, column 255 with relColumn 1 gives (256 %
            // 256) + 1 = 1, and row 65535 with relRow 1 gives row 1.
            stack.Push(ExcelFunctions.ResolveColumnName(((_firstColumn + relColumn) % 256) + 1) + (((_firstRow + relRow) % 65536) + 1) + ":" + ExcelFunctions.ResolveColumnName(((_lastColumn + relColumn) % 256) + 1) + (((_lastRow + relRow) % 65536) + 1));
        }
    }
}
