namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells
{
    internal class BiffFormulaStringCellRecord : BiffFormulaCellRecord
    {
        private string _value = "";

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        /// <param name="value"></param>
        /// <param name="workbook"></param>
        public BiffFormulaStringCellRecord(BiffRecord record, string value, XLWorkbook workbook) : base(BiffFormulaCellTypes.StringFormula, record, workbook)
        {
            // Kind 3 means an empty result, so any value passed in is ignored and the result stays
            // "".
            if(record.Data[6] == 0x03)
            {
                // This is an empty string.
                return;
            }
            _value = value;
        }

        /// <summary>
        /// Gets the value of this record.
        /// This property is overridden to return the value of the string result of the formula
        /// </summary>
        public override object Value
        {
            get { return _value; }
        }


    }
}
