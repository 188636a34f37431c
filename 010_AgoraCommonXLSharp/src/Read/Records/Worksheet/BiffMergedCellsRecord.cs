/*
 * Reads a merged-cells record: a two-byte area count followed by eight-byte areas. Each area
 * becomes an XLMergeCells, and the areas are kept in file order.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// A list of merged areas of the sheet.
    /// </summary>
    internal class BiffMergedCellsRecord : BiffBaseRecord
    {
        private List<XLMergeCells> _areas = new List<XLMergeCells>();

        public BiffMergedCellsRecord(BiffRecord record) : base(record)
        {
            int count = IntegerHelper.getInt2(Record.Data);
            // Areas that would run past the end of the data are dropped, so an oversized count
            // ends the loop early.
            for (int i = 0; i < count && 2 + i * 8 + 8 <= Record.Data.Length; i++)
            {
                int offset = 2 + i * 8;
                // The constructor gets the two-byte fields from offsets 0, 4, 2 and 6, which
                // reorders them from their order in the data.
                _areas.Add(new XLMergeCells(
                    IntegerHelper.getInt2(Record.Data, offset),
                    IntegerHelper.getInt2(Record.Data, offset + 4),
                    IntegerHelper.getInt2(Record.Data, offset + 2),
                    IntegerHelper.getInt2(Record.Data, offset + 6)));
            }
        }

        /// <summary>
        /// The list itself is returned, so a caller's changes are visible to every other holder of
        /// this record.
        /// </summary>
        public List<XLMergeCells> Areas { get { return _areas; } }
    }
}
