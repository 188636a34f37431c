/*
 * Percent token with no body: rebuilding pops the operand already on the stack and pushes it back
 * with a percent sign, so "A1" becomes "A1%".
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaPercent : FormulaBase
    {
        public FormulaPercent(byte[] data, int offset) : base(data, XLFormulas.Percent, offset, 0)
        {
            
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push(stack.Pop() + "%");
        }
    }
}
