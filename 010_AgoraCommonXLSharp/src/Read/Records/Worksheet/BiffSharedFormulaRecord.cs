using System.Text;
using Agora.Common.ExcelNumberFormat;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// 
    /// This record specifies a formula that is shared across a range of cells.
    /// </summary>
    internal class BiffSharedFormulaRecord : BiffBaseRecord
    {
        // Variables

        private int _firstRow;
        private int _firstColumn;
        private int _lastRow;
        private int _lastColumn;
        private string _formula = "";

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        /// <param name="workbook"></param>
        public BiffSharedFormulaRecord(BiffRecord record, XLWorkbook workbook) : base(record)
        {
            // The rows are 16-bit values at offsets 0 and 2, while the columns are single bytes at
            // 4 and 5.
            _firstRow = IntegerHelper.getInt2(Record.Data);
            _lastRow = IntegerHelper.getInt2(Record.Data, 2);
            _firstColumn = record.Data[4];
            _lastColumn = record.Data[5];

            bool isShared = false;
            // The formula text is built once relative to the first cell. Tokens start at offset
            // 10.
            _formula = FormulaBuilder.ToFormula(Record.Data, 10, workbook, ref isShared);
        }

        // Functions

        /// <summary>
        /// builds the formula
        /// </summary>
        /// <param name="workbook">The XLWorkbook object that we're parsing</param>
        /// <returns>Returns a string that represents the formula</returns>
        public string BuildFormula(XLWorkbook workbook)
        {
            // Same as the stored formula: expanded relative to the top-left cell of the range.
            return BuildFormula(workbook, _firstRow, _firstColumn);
        }

        /// <summary>
        /// builds the formula based on the provide new row, column co-ordinates
        /// </summary>
        /// <param name="workbook"></param>
        /// <param name="row">0 based row index</param>
        /// <param name="column">0 based column index</param>
        /// <returns>Returns a string that represents the formula</returns>
        public string BuildFormula(XLWorkbook workbook, int row, int column)
        {
            bool isShared = false;
            // Re-expands the shared tokens for the given cell, so relative references shift to
            // match the row and column.
            return FormulaBuilder.ToFormula(Record.Data, 10, workbook, row, column, ref isShared);
        }

        // Properties

        public string Formula
        {
            get { return _formula; }
        }

        /// <summary>
        /// Gets the first shared formula row.
        /// </summary>
        public int FirstRow
        {
            get { return _firstRow; }
        }


        public int FirstColumn
        {
            get { return _firstColumn; }
        }

        public int LastRow
        {
            get { return _lastRow; }
        }

        public int LastColumn
        {
            get { return _lastColumn; }
        }

        /// <summary>
        /// Gets a string representation to be used in debug mode.
        /// </summary>
        /// <returns>Returns a string representation of this record</returns>
        public override string RecordInformation
        {
            get
            {
                StringBuilder sb = new StringBuilder();

                sb.AppendLine("Shared Formula Record Information");
                // A one-cell range is shown as a single address.
                if (_lastRow != _firstRow || _lastColumn != _firstColumn)
                {
                    // ResolveColumnName takes a 1-based column and the address uses 1-based rows,
                    // so both are shifted by one. For example, column 0 and row 0 give A1.
                    sb.AppendLine("Range = " + ExcelFunctions.ResolveColumnName(_firstColumn + 1) + (_firstRow + 1) + ":" + ExcelFunctions.ResolveColumnName(_lastColumn + 1) + (_lastRow + 1));
                }
                else
                {
                    sb.AppendLine("Cell = " + ExcelFunctions.ResolveColumnName(_firstColumn + 1) + (_firstRow + 1));
                }

                sb.AppendLine("Formula = " + _formula);

                return sb.ToString();
            }
        }
    }
}
