/*
 * Reads a six-byte cross-sheet cell reference made of a sheet index, a row and a column word. It
 * exposes the decoded fields and a text dump, and rebuilds the reference as a quoted sheet name
 * followed by the cell.
 */
using System.Collections.Generic;
using System.Text;
using Agora.Common.XLSharp.Helpers;
using System;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaRef3D : FormulaBase
    {
        const int FormLength = 6;
        int _sheet = 0, _row = 0, _column = 0;
        bool _isRowRelative, _isColumnRelative;

        public FormulaRef3D(byte[] data, int offset, XLFormulas type) : base(data, type, offset, 6)
        {
            // Read through the base's Data: sheet at offset, row at offset + 2, column word at
            // offset + 4.
            _sheet = IntegerHelper.getInt2(Data, offset);
            _row = IntegerHelper.getInt2(Data, offset + 2);
            int c = IntegerHelper.getInt2(Data, offset + 4);
            // The low byte is the column; bit 0x4000 flags the column as relative and bit 0x8000
            // the row.
            _column = c & 0xFF;
            _isColumnRelative = ((c & 0x4000) != 0);
            _isRowRelative = ((c & 0x8000) != 0);
        }

        public int Sheet
        {
            get { return _sheet; }
        }

        public bool IsColumnRelative
        {
            get { return _isColumnRelative; }
        }

        public bool IsRowRelative
        {
            get { return _isRowRelative; }
        }

        public int Row
        {
            get { return _row; }
        }

        public int Column
        {
            get { return _column; }
        }

        public override string FormulaDescription
        {
            get
            {
                StringBuilder sb = new StringBuilder();

                sb.AppendLine("Reference 3D Formula");
                sb.AppendLine("  Sheet = " + _sheet);
                sb.AppendLine("  Row = " + _row);
                sb.AppendLine("  Column = " + _column);
                sb.AppendLine("  Is Row Relative = " + _isRowRelative);
                sb.AppendLine("  Is Column Relative = " + _isColumnRelative);
                return sb.ToString();
            }
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            // The stored sheet index goes through SheetMappings to a worksheet position; a
            // negative result throws instead of producing text.
            int c = workbook.WorkSheets.SheetMappings[_sheet];
            // Offsets wrap as in FormulaRef: column 255 with relColumn 2 gives 257 % 256 = 1, then
            // column number 2.
            if (c > -1) stack.Push("'" + workbook.WorkSheets[c].Name + "'!" + Common.ExcelNumberFormat.ExcelFunctions.ResolveColumnName(( (_column + relColumn) % 256 )+ 1) + ((_row + relRow )%65536 + 1));
            else throw new Exception("Cannot Find Sheet");
        }
    }
}
