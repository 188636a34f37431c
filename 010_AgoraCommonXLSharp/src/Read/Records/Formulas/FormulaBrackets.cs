/*
 * Parenthesis token with no operand bytes. It wraps the current top stack entry in round brackets,
 * so it must come after the expression it encloses.
 */
namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaBrackets : FormulaBase
    {
        public FormulaBrackets(byte[] data, int offset)
            : base(data, XLFormulas.Parenthesis, offset, 0)
        {
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push("(" + stack.Pop() + ")");
        }
    }
}
