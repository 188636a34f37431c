/*
 * Holds an integer formula token: the base gets a two-byte body, read here as one value, and
 * rebuilding pushes its decimal text, so 42 becomes "42".
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaIntegerValue: FormulaBase
    {
        int _value;

        public FormulaIntegerValue(byte[] data, int offset) : base(data, XLFormulas.Integer, offset, 2)
        {
            _value = IntegerHelper.getInt2(data, offset);
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push(_value.ToString());
        }
    }
}
