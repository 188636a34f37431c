/*
 * Applies a prefix operator chosen by the factory to the operand on top of the stack, so symbol "
 * -" and operand "A1" give " -A1".
 */
using System.Collections.Generic;
namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaUnaryOperator : FormulaBase
    {
        string _symbol;

        public FormulaUnaryOperator(byte[] data, int offset, XLFormulas type, string symbol)
            : base(data, type, offset, 0)
        {
            _symbol = symbol;
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push(_symbol + stack.Pop());
        }
    }
}
