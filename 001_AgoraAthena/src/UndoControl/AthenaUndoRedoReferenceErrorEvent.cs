/*
 * Records a cell that was given a reference error in place of its formula. Undo calls
 * RemoveReferenceError with the saved formula, and Redo calls SetHasReferenceError again. Save
 * writes column, formula, row and sheet ID in that order, and Load reads them back in the same
 * order.
 */
using System;
using System.Text;
using Agora.Athena.Datasources;
using System.IO;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoReferenceErrorEvent : AthenaUndoRedoEvent
    {
        /// <summary>
        /// The formula to put back on Undo. It must not be null when saving, because
        /// BinaryWriter.Write(string) throws on null.
        /// </summary>
        private string _oldFormula;
        private int _sheetID;
        private int _row;
        private int _column;

        public AthenaUndoRedoReferenceErrorEvent()
        {
        
        }
        /// <summary>
        /// The arguments arrive as sheet, row, column and formula, but the saved order is column,
        /// formula, row, sheet.
        /// </summary>
        public AthenaUndoRedoReferenceErrorEvent(int sheetID,int row,int column,string oldFormula)
        {
            _column = column;
            _oldFormula = oldFormula;
            _row = row;
            _sheetID = sheetID;
        }
        
        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type
        {
            get { return AthenaUndoRedoTypes.ReferenceError; }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).GetCellAt(_row, _column).RemoveReferenceError(_oldFormula);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).GetCellAt(_row,_column).SetHasReferenceError();
        }

        public void Save(BinaryWriter bw)
        {
            bw.Write(_column);
            bw.Write(_oldFormula);
            bw.Write(_row);
            bw.Write(_sheetID);
        }

        public void Load(BinaryReader br)
        {
            _column = br.ReadInt32();
            _oldFormula = br.ReadString();
            _row = br.ReadInt32();
            _sheetID = br.ReadInt32();

        }

        public string Details
        {
            get { 
                StringBuilder sb=new StringBuilder();

                sb.Append("Sheet ID:" + _sheetID);
                // The row and column are zero-based here, so one is added to each before building
                // the displayed cell reference.
                sb.Append(",Cell:" + ExcelFunctions.ToCellReference(_row + 1, _column + 1));
                sb.Append(",OF:" + _oldFormula);
                return sb.ToString();          
            }
        }


        #endregion
    }
}
