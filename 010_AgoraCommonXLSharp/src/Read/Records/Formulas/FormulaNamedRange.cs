/*
 * Reads a four-byte token whose first two bytes are a 1-based index into workbook.CommandMacros;
 * rebuilding pushes that entry, or "#REF!" when the index is below 1 or above Count, so index 3
 * with two entries gives "#REF!".
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaNamedRange: FormulaBase
    {
        int _namedRangeIndex;

        public FormulaNamedRange(byte[] data, int offset,XLFormulas type):base(data,type,offset,4)
        {
            _namedRangeIndex = IntegerHelper.getInt2(data, offset);
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            if (_namedRangeIndex < 1 || _namedRangeIndex > workbook.CommandMacros.Count)
            {
                stack.Push("#REF!");
                return;
            }
            stack.Push(workbook.CommandMacros[_namedRangeIndex-1]);
        }
    }
}
