/*
 * Stands for a reference that no longer resolves: its four-byte body is skipped, and rebuilding
 * pushes the literal text "#REF" as an operand.
 */
using System.Collections.Generic;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaReferenceError : FormulaBase
    {
        public FormulaReferenceError(byte[] data, int offset, XLFormulas type) : base(data,type,offset,4)
        {
            
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push("#REF");
        }
    }
}
