/*
 * Reads a function call token and, when rebuilding, pops its arguments off the shared stack and
 * pushes the call text. Fixed-argument forms store only a two-byte function index and take the
 * argument count from FormulaFactory.FunctionArgCount; variable forms store a count byte first.
 */
using System.Collections.Generic;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaVariableArgs: FormulaBase
    {
        int _args = 0;
        int _functionIndex = 0;

        public FormulaVariableArgs(byte[] data, int offset, XLFormulas type):base(data,type,offset,3)
        {
            switch (type)
            {
                case XLFormulas.Function1:
                case XLFormulas.Function2:
                case XLFormulas.Function3:
                    _functionIndex = IntegerHelper.getInt2(data, offset); // function IFTAB
                    _args = FormulaFactory.FunctionArgCount((XLFunctions)_functionIndex);
                    // The base was given 3, but fixed forms hold only the two-byte index, so
                    // Length is reset to 2.
                    Length = 2;
                    break;
                case XLFormulas.FunctionVar1:
                case XLFormulas.FunctionVar2:
                case XLFormulas.FunctionVar3:
                    _args = data[offset]; // cparam
                    _functionIndex = IntegerHelper.getInt2(data, offset + 1); // function IFTAB
                    break;
            }
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
            var arguments = new StringBuilder();

            // Index 255 takes the deepest of its _args operands as the function name, so name, x,
            // y on the stack become name(x,y).
            if (_functionIndex == 255)
            {
                arguments.Append(")");
                for (int c = 1; c < _args; c++)
                {
                    arguments.Insert(0, stack.Pop() + (c > 1 ? "," : ""));
                }
                arguments.Insert(0, stack.Pop() + "(");
                stack.Push(arguments.ToString());
            }
            else
            {
                arguments.Append(")");
                // Each popped operand is inserted at the front, which restores push order: A1, B1,
                // C1 with three arguments become (A1,B1,C1).
                for (int c = 0; c < _args; c++)
                {
                    arguments.Insert(0, stack.Pop() + (c > 0 ? "," : ""));
                }

                arguments.Insert(0, "(");

                stack.Push(((XLFunctions)_functionIndex).ToString() + arguments.ToString());
            }
        }
    }
}
