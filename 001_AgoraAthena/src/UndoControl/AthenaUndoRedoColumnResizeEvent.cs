/*
 * Records a column width change on one sheet, so undo sets the old width back and redo sets the
 * new one. Save writes current size, old size, column, then sheet ID, and Load reads in that same
 * order. That order differs from the constructor's parameter order.
 */
using System;
using System.Linq;
using System.Text;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoColumnResizeEvent : AthenaUndoRedoEvent
    {
        int _sheetID;
        int _column;
        int _oldSize;
        int _currentSize;

        /// <summary>
        /// Empty constructor for an instance that Load then fills.
        /// </summary>
        public AthenaUndoRedoColumnResizeEvent()
        { }

        public AthenaUndoRedoColumnResizeEvent(int sheetID, int column, int oldSize, int currentsize)
        {
            this._currentSize = currentsize;
            this._oldSize = oldSize;
            this._column = column;
            this._sheetID = sheetID;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type { get { return AthenaUndoRedoTypes.ResizeColumn; } }

        public void Undo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetColumnWidthAt(_column, _oldSize);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetColumnWidthAt(_column, _currentSize);
        }

        #endregion

        #region Save/Load

        /// <summary>
        /// The field order here is the stream format, so changing it breaks reading of streams
        /// already written.
        /// </summary>
        public void Save(BinaryWriter bw)
        {
            bw.Write(_currentSize);
            bw.Write(_oldSize);
            bw.Write(_column);
            bw.Write(_sheetID);
        }

        public void Load(BinaryReader br)
        {
            _currentSize = br.ReadInt32();
            _oldSize = br.ReadInt32();
            _column = br.ReadInt32();
            _sheetID = br.ReadInt32();
        }

        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("Sheet ID:" + _sheetID);
                // The column is zero-based, so 1 is added before resolving the name. For example,
                // _column 0 passes 1.
                sb.Append(",Column:" + ExcelFunctions.ResolveColumnName(_column + 1));
                sb.Append(",OS:" + _oldSize);
                sb.Append(",CS:" + _currentSize);
                return sb.ToString();
            }
        }
        #endregion
    }
}
