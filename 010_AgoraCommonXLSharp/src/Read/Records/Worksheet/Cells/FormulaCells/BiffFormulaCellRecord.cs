using Agora.Common.XLSharp.Read.Records.Formulas;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells
{
    internal abstract class BiffFormulaCellRecord : BiffCell
    {
        // Variables

        private BiffFormulaCellTypes _type = BiffFormulaCellTypes.ErrorFormula;

        private string _formula = "";
        private bool _isShared;

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="type"></param>
        /// <param name="record">Biff record</param>
        /// <param name="workbook"></param>
        public BiffFormulaCellRecord(BiffFormulaCellTypes type, BiffRecord record, XLWorkbook workbook) : base(BiffCellTypes.FormulaCell, record)
        {
            _type = type;
            // Formula tokens start at offset 22. The builder sets _isShared when the tokens point
            // to a shared formula.
            _formula = FormulaBuilder.ToFormula(record.Data, 22, workbook, ref _isShared);
        }

        // Properties

        /// <summary>
        /// Gets the result value of the formula.
        /// </summary>
        public abstract object Value
        {
            get;
        }

        public BiffFormulaCellTypes FormulaType
        {
            get { return _type; }
        }

        public bool IsShared
        {
            get { return _isShared; }
        }

        public string Formula
        {
            get { return _formula; }
            // The setter is internal so that a shared-formula cell can later be given the expanded
            // text.
            internal set { _formula = value; }
        }

        /// <summary>
        /// Gets a string representation of record for debug purposes
        /// </summary>
        public override string RecordInformation
        {
            get
            {
                return base.RecordInformation + "\r\n" + (_isShared ? "Shared " : "") + _formula;
            }
        }
    }
}
