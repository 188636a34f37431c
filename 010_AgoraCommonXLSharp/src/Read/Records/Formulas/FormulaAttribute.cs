/*
 * Parses an attribute token whose length depends on its flag byte; during formula building only
 * the SUM flag has any effect.
 */
using System.Collections.Generic;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    /// <summary>
    /// Attribute token with 3 operand bytes, plus a jump table for CHOOSE; only its flag byte is inspected.
    /// </summary>
    internal class FormulaAttribute : FormulaBase
    {
        private const int SUM_MASK = 0x10;
        private const int IF_MASK = 0x02;
        private const int GOTO_MASK = 0x08;
        private const int CHOOSE_MASK = 0x04;

        private bool _isFunction = false;

        private bool _isSum = false;
        private bool _isGoto = false;
        private bool _isIF = false;

        public FormulaAttribute(byte[] data, int offset)
            : base(data, XLFormulas.Attribute, offset, GetLength(data, offset))
        {
            // Each flag is tested independently, so one byte can set several of them. _isFunction
            // is true when either the IF or the SUM bit is set.
            _isFunction = ((data[offset] & (IF_MASK | SUM_MASK)) != 0);
            _isSum = ((data[offset] & SUM_MASK) != 0);
            _isIF = ((data[offset] & IF_MASK) != 0);
            _isGoto = ((data[offset] & GOTO_MASK) != 0);
        }

        /// <summary>
        /// Static because the base constructor call needs it before the instance exists. With the
        /// CHOOSE bit set, bytes offset+1 and offset+2 form a count, low byte first; a count of 2
        /// gives 3 + 2 * 3 = 9. Otherwise the length is 3.
        /// </summary>
        private static int GetLength(byte[] data, int offset)
        {
            if ((data[offset] & CHOOSE_MASK) != 0)
            {
                int count = data[offset + 1] | (data[offset + 2] << 8);
                return 3 + 2 * (count + 1);
            }
            return 3;
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            // Only SUM touches the stack, wrapping its top entry in Sum(...).
            if (_isSum)
            {
                stack.Push("Sum(" + stack.Pop() + ")");
            }
        }
    }
}
