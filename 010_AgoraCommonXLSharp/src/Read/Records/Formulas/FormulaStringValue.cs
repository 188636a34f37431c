/*
 * Reads a literal string token in which byte 0 is the character count and bit 0 of byte 1 chooses
 * one or two bytes per character, and rebuilds it wrapped in double quotes.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaStringValue : FormulaBase
    {
        string _value = "";

        public FormulaStringValue(byte[] data,int offset):base(data,XLFormulas.String,offset,0)
        {
            int c = data[offset] & 0xFF;
            if ((data[offset + 1] & 0x01) == 0)
            {
                _value = StringHelper.getASCIIString(data, offset + 2, c);
                Length = c + 2;
                
            }
            else
            {
                _value = StringHelper.getUnicodeString(data, offset + 2, c);
                // Length counts the two header bytes plus the characters, so 5 two-byte characters
                // give 12, while 5 one-byte characters give 7.
                Length = c * 2 + 2;
            }
            
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            stack.Push("\"" + _value + "\"");
        }
    }
}
