/*
 * Records one cell edit, holding the formula text and stored value from before and after the edit,
 * so it can be reversed or reapplied on a workbook and written to or read from a binary stream.
 * Undo first copies the value the cell holds now into the after-value field, then writes the old
 * text and value back. Redo writes the after text and that captured value. Save and Load must
 * mirror each other field by field: three ints, two strings, then two tagged values. Each tagged
 * value is a one-byte Identities tag followed by a double, DateTime ticks, a string or a bool.
 */
using System;
using System.Linq;
using System.Text;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using System.IO;
using Agora.Common.Calculon;

namespace Agora.Athena.UndoControl
{
    class AthenaUndoRedoChangeEvent : AthenaUndoRedoEvent
    {
        /// <summary>
        /// Text shown in the cell. It starts empty, and Save also swaps null for empty because
        /// BinaryWriter.Write(string) cannot take null, so text read back by Load is never null.
        /// </summary>
        string _OldValue = "";
        string _CurrentValue = "";

        /// <summary>
        /// Stored cell values from before and after the edit. They may be null, and Save only
        /// writes a payload for a double, DateTime, string or bool.
        /// </summary>
        object _oldObject;
        object _currentObject;

        /// <summary>
        /// Cell address. Details adds 1 to the row and the column before building a reference, so
        /// these are zero-based.
        /// </summary>
        int _SheetID;
        int _Row;
        int _Column;

        /// <summary>
        /// Leaves every field at its default, for an instance that Load then fills.
        /// </summary>
        internal AthenaUndoRedoChangeEvent()
        { }

        public AthenaUndoRedoChangeEvent(int sheetID, int row, int column, string oldValue, object oldObject, string currentValue, object currentObject)
        {
            this._OldValue = oldValue;
            this._Column = column;
            this._CurrentValue = currentValue;
            this._Row = row;
            this._SheetID = sheetID;
            this._oldObject = oldObject;
            this._currentObject = currentObject;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type { get { return AthenaUndoRedoTypes.Change; } }

        public void Undo(AthenaWorkbook workbook)
        {
            // Refreshes the after-value from the sheet before restoring. A later Redo then
            // reapplies what the cell held at the moment of undo, not the value captured at
            // construction.
            this._currentObject = workbook.GetSheet(_SheetID).GetCellAt(_Row, _Column).StoredObject;
            workbook.GetSheet(_SheetID).SetFormulaAt(_Row, _Column, _OldValue, _oldObject);
        }

        public void Redo(AthenaWorkbook workbook)
        {
            workbook.GetSheet(_SheetID).SetFormulaAt(_Row, _Column, _CurrentValue, _currentObject);
        }

        #endregion

        #region Save/Load

        public void Save(BinaryWriter bw)
        {
            bw.Write(_SheetID);
            bw.Write(_Row);
            bw.Write(_Column);
            // Null text is replaced with empty in the field itself, so the stored text stays empty
            // after Save.
            if (_OldValue==null)
            {
                _OldValue = "";
            }
            bw.Write(_OldValue);
            if (_CurrentValue == null)
            {
                _CurrentValue = "";
            }
            bw.Write(_CurrentValue);

            // The tag goes first so Load knows which payload follows, and null writes Unknown with
            // no payload. Type checks are exact: a boxed double 3.5 writes the Number tag and then
            // 8 bytes.
            if (_oldObject == null)
            {
                bw.Write((Byte)Identities.Unknown);
            }
            else if (_oldObject.GetType() == typeof(double))
            {
                bw.Write((Byte)Identities.Number);
                bw.Write((double)_oldObject);
            }
            else if (_oldObject.GetType() == typeof(DateTime))
            {
                bw.Write((Byte)Identities.Date);
                // Only Ticks is stored, so the DateTime Kind is not kept. Load rebuilds the value
                // with new DateTime(ticks).
                bw.Write(((DateTime)_oldObject).Ticks);
            }
            else if (_oldObject.GetType() == typeof(string))
            {
                bw.Write((Byte)Identities.String);
                bw.Write((string)_oldObject);
            }
            else if (_oldObject.GetType() == typeof(bool))
            {
                bw.Write((Byte)Identities.Boolean);
                bw.Write((bool)_oldObject);
            }

            // The after-value uses the same tagged encoding and must come after the before-value,
            // because Load reads them in that order.
            if (_currentObject == null)
            {
                bw.Write((Byte)Identities.Unknown);
            }
            else if (_currentObject.GetType() == typeof(double))
            {
                bw.Write((Byte)Identities.Number);
                bw.Write((double)_currentObject);
            }
            else if (_currentObject.GetType() == typeof(DateTime))
            {
                bw.Write((Byte)Identities.Date);
                bw.Write(((DateTime)_currentObject).Ticks);
            }
            else if (_currentObject.GetType() == typeof(string))
            {
                bw.Write((Byte)Identities.String);
                bw.Write((string)_currentObject);
            }
            else if (_currentObject.GetType() == typeof(bool))
            {
                bw.Write((Byte)Identities.Boolean);
                bw.Write((bool)_currentObject);
            }
        }

        /// <summary>
        /// Reads fields in exactly the order Save wrote them.
        /// </summary>
        public void Load(BinaryReader br)
        {
            this._SheetID = br.ReadInt32();
            this._Row = br.ReadInt32();
            this._Column = br.ReadInt32();
            this._OldValue = br.ReadString();
            this._CurrentValue = br.ReadString();

            // An Unknown tag matches no case, so the field keeps its prior value, which is null on
            // a fresh instance.
            Identities id = (Identities)br.ReadByte();
            switch (id)
            {
                case Identities.Boolean:
                    _oldObject = br.ReadBoolean();
                    break;

                case Identities.Date:
                    _oldObject = new DateTime(br.ReadInt64());
                    break;

                case Identities.Number:
                    _oldObject = br.ReadDouble();
                    break;

                case Identities.String:
                    _oldObject = br.ReadString();
                    break;
            }

            id = (Identities)br.ReadByte();
            switch (id)
            {
                case Identities.Boolean:
                    _currentObject = br.ReadBoolean();
                    break;

                case Identities.Date:
                    _currentObject = new DateTime(br.ReadInt64());
                    break;

                case Identities.Number:
                    _currentObject = br.ReadDouble();
                    break;

                case Identities.String:
                    _currentObject = br.ReadString();
                    break;
            }
        }

        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                // Sheet ID, then '!', then a reference built from the one-based position. For
                // example, _Row 4 and _Column 2 pass 5 and 3.
                sb.Append(_SheetID + "!" + ExcelFunctions.ToCellReference(_Row + 1, _Column + 1));
                // OV and CV hold the quoted old and current text. OO and CO appear only when the
                // stored object is non-null.
                sb.Append(",OV:'" + _OldValue + "'");
                if (_oldObject != null)
                {
                    sb.Append(",OO:" + _oldObject.ToString());
                }
                sb.Append(",CV:'" + _CurrentValue + "'");
                if (_currentObject != null)
                {
                    sb.Append(",CO:" + _currentObject.ToString());
                }
                return sb.ToString();
            }
        }
        #endregion
    }
}
