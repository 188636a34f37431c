/*
 * Records a whole-sheet size change. Undo resizes the sheet back to the old row and column counts,
 * and Redo resizes it to the current counts. Save writes five Int32 values, 20 bytes in all, in
 * the order sheet ID, old rows, old columns, current rows, current columns. Load must read them
 * back in that same order.
 */
using System;
using System.Text;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoResizeEvent : AthenaUndoRedoEvent
    {
        private int _sheetID;
        private int _oldRowCount, _oldColumnCount;
        private int _currentRowCount,_currentColumnCount;

        public AthenaUndoRedoResizeEvent()
        {
        
        }

        /// <summary>
        /// The argument order is sheet, old rows, old columns, current rows, current columns, which
        /// matches the saved layout.
        /// </summary>
        public AthenaUndoRedoResizeEvent(int sheetID,int oldRowCount,int oldColumnCount,int currentRowCount,int currentColumnCount)
        {
            _sheetID = sheetID;
            _oldColumnCount = oldColumnCount;
            _oldRowCount = oldRowCount;
            _currentColumnCount = currentColumnCount;
            _currentRowCount = currentRowCount;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type
        {
            get { return AthenaUndoRedoTypes.Resize; }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            // Resize takes the row count first, then the column count.
            workbook.GetSheet(_sheetID).Resize(_oldRowCount, _oldColumnCount);

           
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).Resize(_currentRowCount, _currentColumnCount);

         
        }

        public void Save(BinaryWriter bw)
        {
            bw.Write(_sheetID);
            bw.Write(_oldRowCount);
            bw.Write(_oldColumnCount);
            bw.Write(_currentRowCount);
            bw.Write(_currentColumnCount);

        }

        public void Load(BinaryReader br)
        {
            _sheetID = br.ReadInt32();
            _oldRowCount = br.ReadInt32();
            _oldColumnCount = br.ReadInt32();
            _currentRowCount = br.ReadInt32();
            _currentColumnCount = br.ReadInt32();
        }

        /// <summary>
        /// Example: sheet 1 growing from 100 rows and 26 columns to 200 rows and 26 columns gives
        /// "Sheet 1,From 100,26,To 200,26".
        /// </summary>
        public string Details
        {
            get { 
                StringBuilder sb=new StringBuilder();

                sb.Append("Sheet " + _sheetID);
                sb.Append(",From " + _oldRowCount + "," + _oldColumnCount);
                sb.Append(",To " + _currentRowCount + "," + _currentColumnCount);

                return sb.ToString();
            }
        }


        #endregion
    }
}
