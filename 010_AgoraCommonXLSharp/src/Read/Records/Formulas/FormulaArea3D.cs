/*
 * Decodes a 10-byte area reference that also carries a sheet value, and renders it as a quoted
 * sheet name followed by a first:last range. The constructor unpacks the rows, columns and
 * relative flags. The properties and FormulaDescription expose these values. BuildFormulaSymbol
 * resolves the sheet through the workbook only when the formula text is built, so a bad sheet
 * value surfaces there rather than at parse time.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.XLSharp.Read.Records.Formulas
{
    internal class FormulaArea3D : FormulaBase
    {
        /// <summary>
        /// This byte count goes to the base as Length, and FormulaBuilder advances past it plus one
        /// more byte.
        /// </summary>
        private const int FormLength = 10;

        private int _sheet = 0;
        private int _firstRow = 0;
        private int _lastRow = 0;
        private int _firstColumn = 0;
        private int _lastColumn = 0;

        private bool _isFirstRowRelative = false;
        private bool _isLastRowRelative = false;

        private bool _isFirstColumnRelative = false;
        private bool _isLastColumnRelative = false;

        public FormulaArea3D( byte[] data, int offset, XLFormulas type)
            : base(data, type, offset, FormLength)
        {
            // Sheet is at Offset, and the first and last rows at +2 and +4. Column words follow at
            // +6 and +8, each with the column in the low 8 bits, 0x4000 for a relative column and
            // 0x8000 for a relative row.
            _sheet = IntegerHelper.getInt2(Data, Offset);
            _firstRow = IntegerHelper.getInt2(Data, Offset + 2);
            _lastRow = IntegerHelper.getInt2(Data, Offset + 4);
            int temp2 = IntegerHelper.getInt2(Data, offset + 6);

            _firstColumn = (temp2 & 0xFF);
            _isFirstColumnRelative = ((temp2 & 0x4000) != 0);
            _isFirstRowRelative = ((temp2 & 0x8000) != 0);

            temp2 = IntegerHelper.getInt2(Data, Offset + 8);

            _lastColumn = (temp2 & 0xFF);
            _isLastColumnRelative = ((temp2 & 0x4000) != 0);
            _isLastRowRelative = ((temp2 & 0x8000) != 0);
        }

        public int Sheet { get { return _sheet; } }
        public int FirstRow { get { return _firstRow; } }
        public bool IsFirstRowRelative { get { return _isFirstRowRelative; } }
        public int FirstColumn { get { return _firstColumn; } }
        public bool IsFirstColumnRelative { get { return _isFirstColumnRelative; } }
        public int LastRow { get { return _lastRow; } }
        public bool IsLastRowRelative { get { return _isLastRowRelative; } }
        public int LastColumn { get { return _lastColumn; } }
        public bool IsLastColumnRelative { get { return _isLastColumnRelative; } }

        /// <summary>
        /// Multi-line dump of every decoded field, one AppendLine per value, useful for tracing a
        /// parsed token.
        /// </summary>
        public override string FormulaDescription
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Formula Area 3D");
                sb.AppendLine("  Sheet = " + _sheet);
                sb.AppendLine("  First Row = " + _firstRow);
                sb.AppendLine("  First Column = " + _firstColumn);
                sb.AppendLine("  Last Row = " + _lastRow);
                sb.AppendLine("  Last Column = " + _lastColumn);
                sb.AppendLine("  Is First Row Relative = " + _isFirstRowRelative);
                sb.AppendLine("  Is First Column Relative = " + _isFirstColumnRelative);
                sb.AppendLine("  Is Last Row Relative = " + _isLastRowRelative);
                sb.AppendLine("  Is Last Column Relative = " + _isLastColumnRelative);

                return sb.ToString();
            }
        }

        internal override void BuildFormulaSymbol(XLWorkbook workbook, System.Collections.Generic.Stack<string> stack, int relRow, int relColumn)
        {
            // The stored sheet value is mapped to an index into WorkSheets, and -1 means no
            // mapping exists. The exception thrown in that case is caught by FormulaBuilder and
            // becomes the text #ERR!(Cannot Find Sheet).
            int index = workbook.GetSheetIndexFromMapping(_sheet);
            if (index == -1)
                throw new System.Exception("Cannot Find Sheet");

            // The sheet name is always wrapped in single quotes and followed by !. Rows and
            // columns get the same shift, modulo wrap and 1-based conversion as FormulaArea, so
            // first row 4 with relRow 0 prints as row 5.
            stack.Push("'" + workbook.WorkSheets[index].Name + "'!" + ExcelFunctions.ResolveColumnName(((_firstColumn + relColumn) % 256) + 1) + (((_firstRow + relRow) % 65536) + 1) + ":" + ExcelFunctions.ResolveColumnName(((_lastColumn + relColumn) % 256) + 1) + (((_lastRow + relRow) % 65536) + 1));
        }
    }
}
