using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    /// <summary>
    /// Every cell record starts with row, column and XF index as three 16-bit values at offsets 0,
    /// 2 and 4. Subclasses read their data from offset 6.
    /// </summary>
    internal abstract class BiffCell : BiffBaseRecord
    {
        // Variables

        private int _row;
        private int _column;
        private int _xfIndex;
        private BiffCellTypes _type;

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="type"></param>
        /// <param name="record">Biff record</param>
        public BiffCell(BiffCellTypes type, BiffRecord record) : base(record)
        {
            // The type is passed in by each subclass rather than taken from the record, so it
            // shows which wrapper class was built.
            _type = type;

            _row = IntegerHelper.getInt2(Record.Data);
            _column = IntegerHelper.getInt2(Record.Data, 2);
            _xfIndex = IntegerHelper.getInt2(Record.Data, 4);
        }

        // Properties

        public BiffCellTypes Type
        {
            get { return _type; }
        }

        /// <summary>
        /// Get the Row of the cell that is specified by the record
        /// </summary>
        public int Row
        {
            get { return _row; }
        }

        /// <summary>
        /// Get the Column of the cell that is specified by the record
        /// </summary>
        public int Column
        {
            get { return _column; }
        }

        /// <summary>
        /// Masks off the lower 16 bits of Entry A in the XSTsheet
        /// </summary>
        public int XFIndex
        {
            get { return _xfIndex; }
        }

        /// <summary>
        /// String to represent the BiffCell.
        /// </summary>
        /// <returns>Returns label from the BiffCell</returns>
        public override string ToString()
        {
            return base.ToString() + " Cell (" + _row + "," + _column + ") XF = " + _xfIndex;
        }
    }
}
