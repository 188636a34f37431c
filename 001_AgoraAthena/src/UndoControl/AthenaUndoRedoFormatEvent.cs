/*
 * Records a change to a cell's format index. Undo and redo set the old or the new index through
 * SetFormatAt, and the event stores its five ints in a binary stream. Save and Load use the same
 * order: sheet, row, column, old index, current index.
 */
using System;
using System.Linq;
using System.Text;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    class AthenaUndoRedoFormatEvent : AthenaUndoRedoEvent
    {
        int _sheetID;
        int _row;
        int _column;
        int _oldFormatIndex;
        int _currentFormatIndex;

        /// <summary>
        /// Empty constructor for an instance that Load then fills.
        /// </summary>
        public AthenaUndoRedoFormatEvent()
        { }

        /// <summary>
        /// Row and column are zero-based, since Details adds 1 to each.
        /// </summary>
        public AthenaUndoRedoFormatEvent(int sheetID, int row, int column, int oldFormatIndex, int currentFormatIndex)
        {
            this._sheetID = sheetID;
            this._row = row;
            this._column = column;
            this._currentFormatIndex = currentFormatIndex;
            this._oldFormatIndex = oldFormatIndex;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type { get { return AthenaUndoRedoTypes.Format; } }

        public void Undo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetFormatAt(_row, _column, _oldFormatIndex);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetFormatAt(_row, _column, _currentFormatIndex);
        }

        #endregion

        #region Save/Load

        /// <summary>
        /// This order must match Load exactly; any change to one needs the same change to the
        /// other.
        /// </summary>
        public void Save(BinaryWriter bw)
        {
            bw.Write(_sheetID);
            bw.Write(_row);
            bw.Write(_column);
            bw.Write(_oldFormatIndex);
            bw.Write(_currentFormatIndex);
        }

        public void Load(BinaryReader br)
        {
            _sheetID = br.ReadInt32();
            _row = br.ReadInt32();
            _column = br.ReadInt32();
            _oldFormatIndex = br.ReadInt32();
            _currentFormatIndex = br.ReadInt32();
        }

        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                // For example, _row 9 and _column 0 pass 10 and 1 to build the reference.
                sb.Append(_sheetID + "!" + ExcelFunctions.ToCellReference(_row + 1, _column + 1));
                // OF and CF show the raw integer indices.
                sb.Append(",OF:" + _oldFormatIndex);
                sb.Append(",CF:" + _currentFormatIndex);
                return sb.ToString();
            }
        }
        #endregion
    }
}
