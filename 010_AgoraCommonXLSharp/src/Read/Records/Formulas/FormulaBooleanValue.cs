/*
 * Reads a one-byte boolean constant and pushes it onto the formula stack as text.
 */
namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaBooleanValue : FormulaBase
    {
        private bool _value = false;

        public FormulaBooleanValue(byte[] data, int offset)
            : base(data, XLFormulas.Bool, offset, 1)
        {
            // Only 0x01 counts as true, and every other byte reads as false; bool.ToString later
            // prints True or False.
            _value = (data[offset] == 0x01);
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push(_value.ToString());
        }
    }
}
