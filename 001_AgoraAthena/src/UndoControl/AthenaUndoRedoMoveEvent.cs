/*
 * Records a block move within one sheet: source top-left, block size, destination top-left and a
 * list of cell byte arrays. Redo repeats the move from source to destination. Undo moves the
 * destination block back to the source and also passes the stored cells to MoveRange, which the
 * Redo call does not. Callers add cells through AddCell. Save writes seven ints, then for each
 * cell a presence flag followed by a length-prefixed byte array when present, and Load reads the
 * same layout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoMoveEvent : AthenaUndoRedoEvent
    {
        int _sheetID;
        int _startRow;
        int _startColumn;
        int _rowCount;
        int _columnCount;
        int _destRow;
        int _destColumn;

        List<byte[]> _cells;

        /// <summary>
        /// The list is created here as well because Load clears and fills it.
        /// </summary>
        public AthenaUndoRedoMoveEvent()
        {
            _cells = new List<byte[]>();
        }

        public AthenaUndoRedoMoveEvent(int sheetID, int startRow, int startColumn, int rowCount, int columnCount, int destRow, int destColumn)
        {
            _cells = new List<byte[]>();
            this._sheetID = sheetID;
            this._startColumn = startColumn;
            this._startRow = startRow;
            this._rowCount = rowCount;
            this._columnCount = columnCount;
            this._destColumn = destColumn;
            this._destRow = destRow;
        }

        /// <summary>
        /// A null cell adds a null entry, so list positions stay aligned with the order in which
        /// cells were passed in.
        /// </summary>
        public void AddCell(AthenaCell cell)
        {
            if (cell == null)
            {
                this._cells.Add(null);
                return;
            }
            this._cells.Add(cell.ToBytes());
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type { get { return AthenaUndoRedoTypes.MoveCells; } }

        public void Undo(AthenaWorkbook workbook)
        {
            // End row and column are inclusive. For example, destination row 10 with 3 rows covers
            // rows 10 to 12.
            workbook.GetSheet(_sheetID).MoveRange(new AthenaRange(_sheetID, _destRow, _destColumn, _destRow + _rowCount - 1, _destColumn + _columnCount - 1), _startRow, _startColumn, _cells);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).MoveRange(new AthenaRange(_sheetID, _startRow, _startColumn, _startRow + _rowCount - 1, _startColumn + _columnCount - 1), _destRow, _destColumn);
        }

        #endregion

        #region Save/Load

        /// <summary>
        /// The seven ints go out in this fixed order, and Load must read them in exactly the same
        /// order.
        /// </summary>
        public void Save(BinaryWriter bw)
        {
            bw.Write(_columnCount);
            bw.Write(_destColumn);
            bw.Write(_destRow);
            bw.Write(_rowCount);
            bw.Write(_sheetID);
            bw.Write(_startColumn);
            bw.Write(_startRow);

            bw.Write(_cells.Count);
            for (int i = 0; i < _cells.Count; i++)
            {
                // A false flag marks a null cell and carries no payload.
                if (_cells[i] == null)
                {
                    bw.Write(false);
                    continue;
                }
                else
                {
                    bw.Write(true);
                    // The length prefix lets Load read exactly that many bytes with ReadBytes.
                    bw.Write(_cells[i].Length);
                    bw.Write(_cells[i]);
                }
            }
        }

        public void Load(BinaryReader br)
        {
            _columnCount = br.ReadInt32();
            _destColumn = br.ReadInt32();
            _destRow = br.ReadInt32();
            _rowCount = br.ReadInt32();
            _sheetID = br.ReadInt32();
            _startColumn = br.ReadInt32();
            _startRow = br.ReadInt32();

            // t is the entry count and c is each entry's byte length.
            int t = br.ReadInt32();
            int c = 0;
            _cells.Clear();
            for (int i = 0; i < t; i++)
            {
                if (br.ReadBoolean() == true)
                {
                    c = br.ReadInt32();
                    _cells.Add(br.ReadBytes(c));
                    continue;
                }
                _cells.Add(null);
            }
        }

        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("Sheet ID:" + _sheetID);
                // Source shows the full inclusive range, while Dest shows only the one-based
                // top-left cell.
                sb.Append(",Source:" + (new AthenaRange(_sheetID, _startRow, _startColumn, _startRow + _rowCount - 1, _startColumn + _columnCount - 1)).ToString());
                sb.Append(",Dest:" + ExcelFunctions.ToCellReference(_destRow + 1, _destColumn + 1));
                sb.Append(",CC:" + _cells.Count);
                return sb.ToString();
            }
        }
        #endregion
    }
}
