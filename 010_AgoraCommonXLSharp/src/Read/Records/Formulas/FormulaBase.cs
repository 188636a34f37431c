/*
 * Common base for decoded formula tokens. It stores the source bytes, the token's start offset,
 * its type and its byte length. Its no-op BuildFormulaSymbol means tokens that don't override it
 * leave the stack unchanged.
 */
using System.Collections.Generic;
namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal abstract class FormulaBase
    {
        private int _offset = 0;
        private byte[] _data;
        private int _length = 0;

        /// <summary>
        /// For tokens with no bytes of their own: Length becomes 0, so FormulaBuilder advances by
        /// just the single extra byte.
        /// </summary>
        public FormulaBase(byte[] data, XLFormulas type, int offset)
            : this(data, type, offset, 0)
        {
        }

        private XLFormulas _type = XLFormulas.Add;

        public FormulaBase(byte[] data, XLFormulas type, int offset, int length)
        {
            _type = type;
            _data = data;
            _offset = offset;
            _length = length;
        }

        internal virtual void BuildFormulaSymbol(XLWorkbook workbook, Stack<string> stack, int relRow, int relColumn)
        {
        }

        public int Length
        {
            get { return _length; }
            // Protected so a subclass can correct its length after the base constructor has run.
            protected set
            {
                _length = value;
            }
        }

        public byte[] Data
        {
            get { return _data; }
        }

        public int Offset
        {
            get { return _offset; }
        }

        public XLFormulas Type
        {
            get { return _type; }
        }

        public virtual string FormulaDescription
        {
            get { return "Formula Type = " + _type + "\r\n";  }
        }
    }
}
