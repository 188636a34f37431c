/*
 * Records a height change for a single row. Undo calls SetRowHeightAt with the old size, and Redo
 * calls it with the current size. Save writes four Int32 values, 16 bytes in all, in the order
 * current size, old size, row, sheet ID. This is the reverse of the constructor's argument order,
 * and Load reads in that same reversed order.
 */
using System;
using System.Text;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoRowResizeEvent :AthenaUndoRedoEvent
    {
        private int _sheetID;
        private int _row;
        private int _oldSize;
        private int _currentSize;

        public AthenaUndoRedoRowResizeEvent()
        {
        }

        /// <summary>
        /// The current size is the last argument but is saved first, so the argument and saved
        /// orders differ.
        /// </summary>
        public AthenaUndoRedoRowResizeEvent(int sheetID,int row,int oldSize,int currentsize)
        {
            _currentSize = currentsize;
            _oldSize =oldSize;
            _row = row;
            _sheetID = sheetID;
             
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type
        {
            get { return AthenaUndoRedoTypes.ResizeRow; }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetRowHeightAt(_row, _oldSize);
            
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetRowHeightAt(_row, _currentSize);
        }

        public void Save(BinaryWriter bw)
        {
            bw.Write(_currentSize);
            bw.Write(_oldSize);
            bw.Write(_row);
            bw.Write(_sheetID);
        }

        public void Load(BinaryReader br)
        {
             _currentSize=br.ReadInt32();
            _oldSize =br.ReadInt32();
            _row=br.ReadInt32();
            _sheetID = br.ReadInt32();
        }

        /// <summary>
        /// Example: sheet 0, zero-based row 4, old size 15 and current size 30 give "Sheet
        /// ID:0,Row:5,OS:15,CS:30". The row is shown one-based.
        /// </summary>
        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("Sheet ID:" + _sheetID);
                sb.Append(",Row:" + (_row + 1));
                sb.Append(",OS:" + _oldSize);
                sb.Append(",CS:" + _currentSize);
                return sb.ToString();
            }
        }

        #endregion
    }
}
