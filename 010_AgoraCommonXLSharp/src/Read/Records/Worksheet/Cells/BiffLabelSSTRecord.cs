using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    internal class BiffLabelSSTRecord : BiffCell
    {
        // Variables

        private int _stringIndex;

        // Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="BiffLabelSSTRecord"/> class.
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffLabelSSTRecord(BiffRecord record) : base(BiffCellTypes.SharedStringTableCell, record)
        {
            // The shared string table index is a 4-byte value at offset 6, right after the common
            // cell header.
            _stringIndex = IntegerHelper.getInt4(Record.Data, 6);
        }

        /// <summary>
        /// Gets the Index into the shared string table.
        /// </summary>
        public int StringIndex
        {
            get { return _stringIndex; }
        }

        public override string ToString()
        {
            return base.ToString() + ", String Index = " + _stringIndex;
        }
    }
}
