/*
 * Records adding, removing or updating a named range so it can be reversed and replayed. Range
 * bounds are copied into plain DataStorage records at construction. ToNamedRange rebuilds them
 * into AthenaNamedRange objects against the workbook when undo or redo runs. A sheet ID of -1
 * sends Add and Remove to the workbook's own named ranges, and any other value sends them to that
 * sheet. Add and Remove mirror each other using _data, and a sheet-scoped Update applies _oldData
 * on undo and _data on redo.
 */
using System;
using System.Linq;
using System.Text;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using System.IO;

namespace Agora.Athena.UndoControl
{
    public class AthenaUndoRedoNamedRangeEvent : AthenaUndoRedoEvent
    {
        /// <summary>
        /// Plain bounds of one range. Bounds that a full-row or full-column flag caused to be
        /// skipped stay at 0.
        /// </summary>
        private class DataStorage
        {
            public int SheetID;
            public int RowStart;
            public int RowEnd;
            public int ColumnStart;
            public int ColumnEnd;
            public bool IsFullRow;
            public bool IsFullColumn;
        }

        /// <summary>
        /// The operation this event records, which selects the branch taken in Undo and Redo.
        /// </summary>
        public enum EventTypes
        {
            Add,
            Remove,
            Update
        }

        string _name;
        /// <summary>
        /// -1 means workbook scope; otherwise this is the ID of the sheet that owns the name. It is
        /// separate from each record's SheetID, which gives the sheet its cells lie on.
        /// </summary>
        int _sheetID;
        DataStorage[] _data;
        DataStorage[] _oldData;
        EventTypes _type;

        public AthenaUndoRedoNamedRangeEvent()
        {

        }

        /// <summary>
        /// Used for Add and Remove events, with the type argument choosing which. The other
        /// constructor builds Update events and also keeps the old ranges.
        /// </summary>
        public AthenaUndoRedoNamedRangeEvent(int sheetID, EventTypes type, string name, AthenaNamedRange[] ranges)
        {
            this._name = name;
            this._type = type;
            this._sheetID = sheetID;
            this._data = new DataStorage[ranges.Length];
            for (int i = 0; i < ranges.Length; i++)
            {
                this._data[i] = new DataStorage();
                this._data[i].SheetID = ranges[i].StartCell.Sheet.SheetID;
                this._data[i].IsFullRow = ranges[i].IsFullRowSelection;
                this._data[i].IsFullColumn = ranges[i].IsFullColumnSelection;
                // A full-column selection skips both row bounds and a full-row selection skips
                // both column bounds, leaving them at 0. For example, a full column keeps
                // ColumnStart and ColumnEnd, while RowStart and RowEnd stay 0.
                if (!this._data[i].IsFullColumn)
                {
                    this._data[i].RowStart = ranges[i].StartCell.Row;
                    this._data[i].RowEnd = ranges[i].EndCell.Row;
                }
                if (!this._data[i].IsFullRow)
                {
                    this._data[i].ColumnStart = ranges[i].StartCell.Column;
                    this._data[i].ColumnEnd = ranges[i].EndCell.Column;
                }
            }
        }

        /// <summary>
        /// Sets the type to Update and snapshots both the new and the old ranges.
        /// </summary>
        public AthenaUndoRedoNamedRangeEvent(int sheetID, string name, AthenaNamedRange[] oldRanges, AthenaNamedRange[] newRanges)
        {
            this._name = name;
            this._sheetID = sheetID;
            this._type = EventTypes.Update;
            this._data = new DataStorage[newRanges.Length];
            for (int i = 0; i < newRanges.Length; i++)
            {
                this._data[i] = new DataStorage();
                this._data[i].SheetID = newRanges[i].StartCell.Sheet.SheetID;
                this._data[i].IsFullRow = newRanges[i].IsFullRowSelection;
                this._data[i].IsFullColumn = newRanges[i].IsFullColumnSelection;
                if (!this._data[i].IsFullColumn)
                {
                    this._data[i].RowStart = newRanges[i].StartCell.Row;

                }
                // In this constructor the end row and end column are copied whatever the flags;
                // only the start bounds are skipped.
                this._data[i].RowEnd = newRanges[i].EndCell.Row;

                if (!this._data[i].IsFullRow)
                {
                    this._data[i].ColumnStart = newRanges[i].StartCell.Column;
                }
                this._data[i].ColumnEnd = newRanges[i].EndCell.Column;
            }
            // The old ranges are copied by the same rules as the new ones above.
            this._oldData = new DataStorage[oldRanges.Length];
            for (int i = 0; i < oldRanges.Length; i++)
            {
                this._oldData[i] = new DataStorage();
                this._oldData[i].SheetID = oldRanges[i].StartCell.Sheet.SheetID;
                this._oldData[i].IsFullRow = oldRanges[i].IsFullRowSelection;
                this._oldData[i].IsFullColumn = oldRanges[i].IsFullColumnSelection;
                if (!this._oldData[i].IsFullColumn)
                {
                    this._oldData[i].RowStart = oldRanges[i].StartCell.Row;
                }
                this._oldData[i].RowEnd = oldRanges[i].EndCell.Row;

                if (!this._oldData[i].IsFullRow)
                {
                    this._oldData[i].ColumnStart = oldRanges[i].StartCell.Column;
                }
                this._oldData[i].ColumnEnd = oldRanges[i].EndCell.Column;
            }
        }

        /// <summary>
        /// Looks up the start and end cells on each record's own sheet, so that sheet must exist
        /// when undo or redo runs. Skipped bounds come back as row or column 0.
        /// </summary>
        private static AthenaNamedRange[] ToNamedRange(DataStorage[] data, AthenaWorkbook workbook)
        {
            AthenaNamedRange[] range = new AthenaNamedRange[data.Length];
            for (int i = 0; i < data.Length; i++)
            {
                range[i] = new AthenaNamedRange(workbook.GetSheet(data[i].SheetID).GetCellAt(data[i].RowStart, data[i].ColumnStart), workbook.GetSheet(data[i].SheetID).GetCellAt(data[i].RowEnd, data[i].ColumnEnd), data[i].IsFullRow, data[i].IsFullColumn);
            }
            return range;
        }

        #region AthenaUndoRedoEvent Members

        public AthenaUndoRedoTypes Type { get { return AthenaUndoRedoTypes.NamedRange; } }

        public string Details
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("Name:" + this._name);
                sb.Append(",SID:" + this._sheetID);
                sb.Append(",ET:" + this._type);
                // RC counts the entries in _data only.
                sb.Append(",RC:" + this._data.Length);
                return sb.ToString();
            }
        }

        public void Undo(AthenaWorkbook workbook)
        {
            switch (this._type)
            {
                case EventTypes.Add:
                    // Undoing an Add removes the name alone, so no range data is needed.
                    if (this._sheetID == -1)
                    {
                        workbook.RemoveNamedRange(this._name);
                    }
                    else
                    {
                        workbook.GetSheet(this._sheetID).RemoveNamedRange(this._name);
                    }
                    break;
                case EventTypes.Remove:
                    // Undoing a Remove re-creates the name from _data, the ranges captured at
                    // construction.
                    if (this._sheetID == -1)
                    {
                        workbook.AddNamedRange(this._name, ToNamedRange(this._data, workbook));
                    }
                    else
                    {
                        workbook.GetSheet(this._sheetID).AddNamedRange(this._name, ToNamedRange(this._data, workbook));
                    }
                    break;
                case EventTypes.Update:
                    if (this._sheetID == -1)
                    {

                    }
                    else
                    {
                        // Restores the earlier ranges held in _oldData.
                        workbook.GetSheet(this._sheetID).UpdateNamedRange(this._name, ToNamedRange(this._oldData, workbook));
                    }
                    break;
            }
        }

        public void Redo(AthenaWorkbook workbook)
        {
            switch (this._type)
            {
                case EventTypes.Add:
                    if (this._sheetID == -1)
                    {
                        workbook.AddNamedRange(this._name, ToNamedRange(this._data, workbook));
                    }
                    else
                    {
                        workbook.GetSheet(this._sheetID).AddNamedRange(this._name, ToNamedRange(this._data, workbook));
                    }
                    break;
                case EventTypes.Remove:
                    if (this._sheetID == -1)
                    {
                        workbook.RemoveNamedRange(this._name);
                    }
                    else
                    {
                        workbook.GetSheet(this._sheetID).RemoveNamedRange(this._name);
                    }
                    break;
                case EventTypes.Update:
                    if (this._sheetID == -1)
                    {
                    }
                    else
                    {
                        // Reapplies the newer ranges held in _data.
                        workbook.GetSheet(this._sheetID).UpdateNamedRange(this._name, ToNamedRange(this._data, workbook));
                    }
                    break;
            }
        }

        #endregion

        #region Save/Load

        public void Save(BinaryWriter bw)
        {

        }

        public void Load(BinaryReader br)
        {

        }

        #endregion
    }
}
