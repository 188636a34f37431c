/*
 * Records a style index change on one cell. Undo calls SetStyleAt with the old index, and Redo
 * calls it with the current index. Save writes five Int32 values, 20 bytes in all, in the order
 * sheet ID, row, column, old index, current index. Load reads them back in the same order, so
 * adding a field means changing both methods together.
 */
using System;
using System.Text;
using Agora.Athena.Datasources;
using System.IO;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Athena.UndoControl
{
    internal class AthenaUndoRedoStyleEvent:AthenaUndoRedoEvent
    {
        private int _sheetID;
        private int _row;
        private int _column;
        private int _oldStyleIndex;
        private int _currentStyleIndex;
      

        public AthenaUndoRedoStyleEvent()
        {
        
        }

        
        /// <summary>
        /// The row and column are zero-based. The style indexes are passed straight to SetStyleAt
        /// and are not checked here.
        /// </summary>
        public AthenaUndoRedoStyleEvent(int sheetID,int row,int column,int oldStyleIndex,int currentStyleIndex)
        {
            _sheetID = sheetID;
            _row = row;
            _column = column;
            _oldStyleIndex = oldStyleIndex;
            _currentStyleIndex = currentStyleIndex;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type
        {
            get { return AthenaUndoRedoTypes.Style; }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetStyleAt(_row, _column, _oldStyleIndex);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetStyleAt(_row, _column, _currentStyleIndex);
        }

        public void Save(BinaryWriter bw)
        {
            bw.Write(_sheetID);
            bw.Write(_row);
            bw.Write(_column);
            bw.Write(_oldStyleIndex);
            bw.Write(_currentStyleIndex);
        }

        public void Load(BinaryReader br)
        {
            _sheetID= br.ReadInt32();
            _row=br.ReadInt32();
            _column=br.ReadInt32();
            _oldStyleIndex=br.ReadInt32();
            _currentStyleIndex=br.ReadInt32();        
        }

        /// <summary>
        /// Example: sheet 3 with old index 0 and current index 7 gives "3!", a one-based cell
        /// reference, then ",OS:0,CS:7".
        /// </summary>
        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append(_sheetID + "!" + ExcelFunctions.ToCellReference(_row + 1, _column + 1));
                sb.Append(",OS:"+_oldStyleIndex);
                sb.Append(",CS:" + _currentStyleIndex);
                return sb.ToString();
            }
        }

        #endregion
    }
}
