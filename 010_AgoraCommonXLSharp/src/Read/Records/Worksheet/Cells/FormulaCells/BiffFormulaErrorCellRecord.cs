namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells
{
    internal class BiffFormulaErrorCellRecord : BiffFormulaCellRecord
    {
        // Variables
        private int _errorCode;


        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        /// <param name="workbook"></param>
        public BiffFormulaErrorCellRecord(BiffRecord record, XLWorkbook workbook) : base(BiffFormulaCellTypes.ErrorFormula, record, workbook)
        {
            // Byte 8 holds the error code; it is returned boxed as an int.
            _errorCode = record.Data[8];
        }

        /// <summary>
        /// Gets the value of this record.
        /// This property is overridden to return the value of the error result of the formula
        /// </summary>
        public override object Value
        {
            get
            {
                return _errorCode;
            }
        }

    }
}
