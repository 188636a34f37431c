/*
 * Turns a token byte stream into formula text. Tokens are read in order through FormulaFactory,
 * and each one pushes or combines strings on a shared stack in reverse-Polish fashion. The final
 * top entry becomes the formula. Failures yield text beginning with #ERR! instead of an exception.
 */
using System;
using System.Collections.Generic;
using Agora.Common.XLSharp.Read;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaBuilder
    {
        public static string ToFormula(byte[] data, int offset, XLWorkbook workbook, ref bool isSharedFormula)
        {
            // No relative shift: both row and column offsets are 0.
            FormulaBuilder fb = new FormulaBuilder(data, offset, workbook, 0, 0, ref isSharedFormula);
            return fb.Formula;
        }

        public static string ToFormula(byte[] data, int offset, XLWorkbook workbook, int relRow, int relColumn, ref bool isSharedFormula)
        {
            FormulaBuilder fb = new FormulaBuilder(data, offset, workbook, relRow, relColumn, ref isSharedFormula);
            return fb.Formula;
        }

        private String _formula = "";

        private Stack<string> _stack = new Stack<string>();

        private FormulaBuilder(byte[] data, int offset, XLWorkbook workbook, int relRow, int relColumn, ref bool isSharedFormula)
        {
            try
            {
                while (offset < data.Length)
                {
                    FormulaBase f = FormulaFactory.ReadFormula(data, offset);
                    
                    // An Expr token marks the formula as shared; this flag is only ever set to
                    // true here.
                    if (f.Type == XLFormulas.Expr)
                    {
                        isSharedFormula = true;
                    }

                    // Decoding stops at the first unsupported token, and the result names that
                    // token's type.
                    if (f.GetType() == typeof(FormulaUnsupported))
                    {
                        _formula = "#ERR!(" + f.Type + ")";
                        return;
                    }

                    // Each token spans its Length plus one byte, so the next read starts just past
                    // it.
                    offset += f.Length + 1;
                    f.BuildFormulaSymbol(workbook, _stack, relRow, relColumn);
                }
            }
            catch (Exception e)
            {
                // Errors from decoding, a missing sheet or popping an empty stack all end here as
                // #ERR! plus the message.
                _formula = "#ERR!(" + e.Message + ")";
                return;
            }

            // Only the top entry becomes the formula; anything beneath it is dropped.
            _formula = _stack.Pop();
        }

        public String Formula
        {
            get { return _formula; }
        }
    }
}
