/*
 * Reads the same four-byte row and column layout as FormulaRef, exposes the decoded row, column
 * and relative flags, and rebuilds the cell text with offsets wrapped to 256 columns and 65536
 * rows.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaRefV : FormulaBase
    {
        int _row = 0, _column = 0;
        bool _isRowRelative, _isColumnRelative;

        public FormulaRefV(byte[] data, int offset, XLFormulas type):base(data,type,offset,4)
        {
            _row = IntegerHelper.getInt2(data, offset);
             int c = IntegerHelper.getInt2(data, offset + 2);
            // Masking already limits the column to 0 through 255, so the byte cast leaves the
            // value unchanged.
            _column = (byte)(c & 0xFF);
            _isColumnRelative = ((c & 0x4000) != 0);
            _isRowRelative = ((c & 0x8000) != 0);
        }

        public bool IsRowRelative
        {
            get { return _isRowRelative; }
        }

        public bool IsColumnRelative
        {
            get { return _isColumnRelative; }
        }

        public int Row
        {
            get { return _row; }
        }

        public int Column
        {
            get { return _column; }
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push(Common.ExcelNumberFormat.ExcelFunctions.ResolveColumnName(((_column + relColumn) % 256) + 1) + ((_row + relRow) % 65536 + 1));
        }
    }
}
