namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    /// <summary>
    /// 
    /// This Biff record represents a blank style.
    /// </summary>
    internal class BiffBlankCellRecord : BiffCell
    {
        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffBlankCellRecord"/> class.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffBlankCellRecord(BiffRecord record) : base(BiffCellTypes.BlankCell, record)
        {

        }
    }
}
