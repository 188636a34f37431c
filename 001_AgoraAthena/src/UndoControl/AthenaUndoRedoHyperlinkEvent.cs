/*
 * Records a hyperlink change on one cell. Undo restores the previous URL and redo the new one,
 * both through SetLinkURLAt. Save writes sheet, row, column, old URL, new URL, and Load reads them
 * back in that order.
 */
using System;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    class AthenaUndoRedoHyperlinkEvent : AthenaUndoRedoEvent
    {
        int _sheetID;
        int _row;
        int _column;
        
        string _oldURL;
        string _newURL;

        /// <summary>
        /// Empty constructor for an instance that Load then fills.
        /// </summary>
        public AthenaUndoRedoHyperlinkEvent()
        { }

        public AthenaUndoRedoHyperlinkEvent(int sheetID, int row, int column, string oldURL, string newURL)
        {
            this._sheetID = sheetID;
            this._row = row;
            this._column = column;
            this._oldURL = oldURL;
            this._newURL = newURL;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type { get { return AthenaUndoRedoTypes.Hyperlink; } }

        /// <summary>
        /// Always returns an empty string, so this event adds no text to detail listings.
        /// </summary>
        public string Details
        {
            get
            {
                return "";
            }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetLinkURLAt(_row, _column, _oldURL);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_sheetID).SetLinkURLAt(_row, _column, _newURL); ;
        }

        #endregion

        #region Save/Load

        public void Save(BinaryWriter bw)
        {
            bw.Write(_sheetID);
            bw.Write(_row);
            bw.Write(_column);
            // URLs are written as length-prefixed strings with no null substitution, so both must
            // be set before Save.
            bw.Write(_oldURL);
            bw.Write(_newURL);
        }

        public void Load(BinaryReader br)
        {
            _sheetID = br.ReadInt32();
            _row = br.ReadInt32();
            _column = br.ReadInt32();
            _oldURL = br.ReadString();
            _newURL = br.ReadString();
        }
        #endregion
    }
}
