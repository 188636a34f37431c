using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    /// <summary>
    /// 
    /// This Biff record represents a cell with a Number value
    /// </summary>
    internal class BiffNumberCellRecord : BiffCell
    {
        // Variables

        private double _value;

        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffNumberCellRecord"/> class.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffNumberCellRecord(BiffRecord record) : base(BiffCellTypes.NumberCell, record)
        {
            // An 8-byte IEEE double taken from offset 6.
            _value = DoubleHelper.GetDouble(Record.Data, 6);
        }
        
        // Properties

        /// <summary>
        /// Gets the value that this cell points at
        /// </summary>
        public double Value
        {
            get
            {
                return _value;
            }
        }
    }
}
