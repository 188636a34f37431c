using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells
{
    internal class BiffFormulaNumberCellRecord : BiffFormulaCellRecord
    {
        // Variables
        private double _value;

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        /// <param name="workbook"></param>
        public BiffFormulaNumberCellRecord(BiffRecord record, XLWorkbook workbook)
            : base(BiffFormulaCellTypes.NumberFormula, record, workbook)
        {
            // For a numeric result, bytes 6-13 hold the double itself.
            _value = DoubleHelper.GetDouble(Record.Data, 6);
        }

        /// <summary>
        /// Gets the value of this record.
        /// This property is overridden to return the value of the numeric result of the formula
        /// </summary>
        public override object Value
        {
            get
            {
                return _value;
            }
        }

    }
}
