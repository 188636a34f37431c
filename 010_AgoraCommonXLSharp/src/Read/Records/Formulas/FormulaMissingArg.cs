/*
 * Stands for an omitted function argument: it has no body and pushes an empty string, so a
 * function token still pops its full argument count.
 */
using System.Collections.Generic;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaMissingArg : FormulaBase
    {
        public FormulaMissingArg(byte[] data, int offset) : base(data, XLFormulas.MissingArg, offset, 0) { }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push("");
        }
    }
}
