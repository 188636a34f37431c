/*
 * Reads a 4-byte token holding a row and a column and renders it as RELTO(cell). FormulaBuilder
 * also uses this token's type to flag the formula as shared.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaExpr : FormulaBase
    {
        private int _row = 0;
        private int _column = 0;

        public FormulaExpr(byte[] data, int offset)
            : base(data, XLFormulas.Expr, offset, 4)
        {
            _row = IntegerHelper.getInt2(data, offset);
            _column = IntegerHelper.getInt2(data, offset + 2);
        }

        public int Row
        {
            get { return _row; }
        }

        public int Column
        {
            get { return _column; }
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            // Unlike the area tokens, relRow and relColumn are not applied. Row 4 and column 2
            // print as the column name for index 3 followed by row 5.
            stack.Push("RELTO(" + ExcelFunctions.ResolveColumnName(_column + 1) + (_row + 1) + ")");
        }
    }
}
