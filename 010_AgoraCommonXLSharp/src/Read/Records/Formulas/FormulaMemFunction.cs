/*
 * Reads a token that wraps a run of nested formula tokens and keeps them as a list, exposed by
 * index and count and listed one per line in FormulaDescription.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaMemFunction : FormulaBase
    {
        List<FormulaBase> _formulas;

        public FormulaMemFunction(byte[] data, int offset, XLFormulas type): base(data,type,offset)
        {
            _formulas = new List<FormulaBase>();
            // The first two bytes hold the size of the nested tokens; adding 2 counts that size
            // field, so a stored 5 gives Length 7 and the loop reads while c < 5.
            Length = IntegerHelper.getInt2(data, offset) + 2;
            int c = 0;
            FormulaBase b=null;

            while (c < Length - 2)
            {
                b = FormulaFactory.ReadFormula(data, c + offset + 2);
                _formulas.Add(b);
                // ReadFormula consumes a type byte before each body, so each step moves past
                // Length + 1 bytes.
                c += b.Length+1;
            }
        }

        public FormulaBase this[int index]
        {
            get
            {
                return _formulas[index];
            }
        }

        public int Count
        {
            get
            {
                return _formulas.Count;
            }
        }

        public override string FormulaDescription
        {
            get
            {
                StringBuilder sb = new StringBuilder();

                sb.AppendLine("Formula Memory Function");

                for (int c = 0; c < _formulas.Count; c++)
                {
                    sb.AppendLine(_formulas[c].FormulaDescription);
                }

                return sb.ToString();
            }
        }
    }
}
