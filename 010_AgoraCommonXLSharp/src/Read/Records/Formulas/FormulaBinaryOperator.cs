/*
 * Combines the top two stack entries with an operator symbol given at construction; the token
 * itself holds no operand bytes.
 */
using System.Collections.Generic;
namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaBinaryOperator : FormulaBase
    {
        private string _symbol;

        public FormulaBinaryOperator(byte[] data, int offset, XLFormulas type,
                              string symbol)
            : base(data, type, offset, 0)
        {
            _symbol = symbol;
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            // The top entry is the right operand, so it is popped first. With "A1" then "2" pushed
            // and symbol +, the result is A1 + 2.
            string first = stack.Pop();
            string second = stack.Pop();
            stack.Push(second + " " + _symbol + " " + first);
        }
    }
}
