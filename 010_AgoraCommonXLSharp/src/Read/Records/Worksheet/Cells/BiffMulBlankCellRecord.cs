/*
 * Reads a run of consecutive blank cells in one row, keeping one XF index per column from
 * ColumnFirst to ColumnLast; the indexer takes a zero-based position within that run.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells
{
    /// <summary>
    /// 
    /// This record represents several blank cells of the same data type 
    /// </summary>
    internal class BiffMulBlankCellRecord : BiffCell
    {
        // Variables

        private int _colLast;
        private List<int> _xfIndices = new List<int>();

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffMulBlankCellRecord(BiffRecord record) : base(BiffCellTypes.MultipleBlankCells, record)
        {
            // The last column is stored in the final two bytes of the record, after the XF index
            // list.
            _colLast = IntegerHelper.getInt2(Record.Data, Record.Length - 2);

            // Example: first column 2 and last column 5 give 4 entries read at offsets 4, 6, 8 and
            // 10; if the last column is below the first, the list stays empty.
            for(int noCells = _colLast-Column+1, offset=0;noCells>0;noCells--,offset++)
            {
                _xfIndices.Add(IntegerHelper.getInt2(Record.Data, offset * 2 + 4));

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
