/*
 * Parses the extern-sheet table from a record's data: a two-byte entry count followed by six-byte
 * entries. Each entry is kept as an array of three integers, which the index-based getters read
 * back.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// The table that 3D references index: each entry names a supporting book and a sheet range in
    /// it.
    /// </summary>
    internal class BiffExternSheetRecord : BiffBaseRecord
    {
        private List<int[]> _entries = new List<int[]>();

        public BiffExternSheetRecord(BiffRecord record) : base(record)
        {
            int count = IntegerHelper.getInt2(Record.Data);
            // The loop stops at the stated count or when the next six-byte entry would run past
            // the data, so a count too large for the record yields fewer entries. For example, 14
            // bytes hold two entries: 8 <= 14 and 14 <= 14, but not 20.
            for (int i = 0; i < count && 2 + i * 6 + 6 <= Record.Data.Length; i++)
            {
                int offset = 2 + i * 6;
                // The two sheet fields are cast through short, so stored values of 0x8000 and
                // above come back negative (0xFFFF becomes -1); the book index is not cast.
                _entries.Add(new int[] {
                    IntegerHelper.getInt2(Record.Data, offset),
                    (short)IntegerHelper.getInt2(Record.Data, offset + 2),
                    (short)IntegerHelper.getInt2(Record.Data, offset + 4) });
            }
        }

        public int Count { get { return _entries.Count; } }

        /// <summary>
        /// The getters throw for an index outside 0 to Count-1, as the list indexer does.
        /// </summary>
        public int GetSupportingBookIndex(int index) { return _entries[index][0]; }
        public int GetFirstSheet(int index) { return _entries[index][1]; }
        public int GetLastSheet(int index) { return _entries[index][2]; }
    }
}
