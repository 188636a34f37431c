/*
 * Reads an 8-byte floating-point constant with DoubleHelper.GetDouble and pushes it onto the
 * formula stack as text.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaDoubleValue : FormulaBase
    {
        private double _value = 0;

        public FormulaDoubleValue(byte[] data, int offset)
            : base(data, XLFormulas.Double, offset, 8)
        {
            // The value is read once at construction; Length 8 tells FormulaBuilder how far to
            // advance past it.
            _value = DoubleHelper.GetDouble(data, offset);
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            // Uses invariant-culture formatting, so the decimal separator is the same on every machine.
            stack.Push(_value.ToString(System.Globalization.CultureInfo.InvariantCulture));
        }
    }
}
