/*
 * Reads a run of numeric cells in one row: each column from ColumnFirst to ColumnLast has a 6-byte
 * entry holding an XF index and an RK-encoded number, kept in two parallel lists that share the
 * zero-based position used by the indexer and GetRKValue.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    internal class BiffMulRKCellRecord : BiffCell
    {
        // Variables

        private int _colLast;
        private List<int> _xfIndices = new List<int>();
        private List<double> _rkValues = new List<double>();

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffMulRKCellRecord(BiffRecord record) : base(BiffCellTypes.MultipleRKCells, record)
        {
            _colLast = IntegerHelper.getInt2(Record.Data, Record.Length - 2);

            // Entry i starts at 4 + 6i with its XF index, and its 4-byte RK value follows at 6 +
            // 6i. Example: columns 1 to 3 give entries at 4, 10 and 16, with the last column at
            // offset 22.
            for (int noCells = _colLast - Column + 1, offset = 0; noCells > 0; noCells--, offset++)
            {
                _xfIndices.Add(IntegerHelper.getInt2(Record.Data, offset * 6 + 4));
                _rkValues.Add(DoubleHelper.GetDouble(IntegerHelper.getInt4(Record.Data, offset * 6 + 6)));
            }
        }

        // Properties

        public int Count
        {
            get
            {
                return _xfIndices.Count;
            }
        }

        public double GetRKValue(int index)
        {
            return _rkValues[index];
        }

        public int this[int index]
        {
            get
            {
                return _xfIndices[index];
            }
        }

        public int ColumnFirst
        {
            get { return Column; }
        }

        public int ColumnLast
        {
            get
            {
                return _colLast;
            }
        }

    }
}
