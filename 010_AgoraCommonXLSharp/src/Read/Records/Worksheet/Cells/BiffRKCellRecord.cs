using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    /// <summary>
    /// 
    /// This Biff record represents a cell with an RK Number value
    /// </summary>
    internal class BiffRKCellRecord : BiffCell
    {
        // Variables

        private double _value;

        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffRKCellRecord"/> class.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffRKCellRecord(BiffRecord record) : base(BiffCellTypes.RKCell, record)
        {
            // The value is a packed 4-byte RK number, expanded to a double by the integer overload
            // of GetDouble.
            _value = DoubleHelper.GetDouble(IntegerHelper.getInt4(Record.Data, 6));
        }

        // Properties

        public double Value
        {
            get { return _value; }
        }
    }
}
