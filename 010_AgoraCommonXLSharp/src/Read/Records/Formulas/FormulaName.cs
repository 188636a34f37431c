/*
 * Reads a six-byte name token, taking a four-byte index from bytes 2 to 5, and rebuilds it as the
 * ExternalNames entry at index minus one, so index 1 yields entry 0.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaName : FormulaBase
    {
        int _externalFunctionIndex;

        public FormulaName(byte[] data, int offset,XLFormulas type) : base(data,type,offset,6)
        {
            _externalFunctionIndex = IntegerHelper.getInt4(data, offset+2);
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            //Skip index
            stack.Push(workbook.ExternalNames[_externalFunctionIndex-1]);
        }
    }
}
