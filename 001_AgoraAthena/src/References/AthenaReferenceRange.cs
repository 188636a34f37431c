/*
 * Models a formula's reference to a rectangular block of cells on one worksheet. It renders itself
 * as address text: "#REF!", a shifted relative form, a column-only or row-only form, plain
 * corners, or a quoted sheet-qualified form. It can also render as an index token. Through
 * AddReferences or the binary constructor it registers a source cell as a dependent of every cell
 * in the block. It then listens to its sheet and workbook, marking that source with a reference
 * error or extending its dependencies as rows and columns change; RemoveReferences undoes this.
 * The range is also its own enumerator, so MoveNext, MoveDown and MoveAcross share one cursor, and
 * GetEnumerator or Reset restarts it.
 */
using System;
using System.Collections.Generic;
using System.IO;

using Agora.Athena.Datasources;
using Agora.Athena.Formatting;

using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;


namespace Agora.Athena.References
{
    public class AthenaReferenceRange : CalculationReference, AthenaReferenceHolder, IEnumeratorCalculon<Calculatable>
    {
        /// <summary>
        /// The cell whose formula holds this range. It is set by the binary constructor or
        /// AddReferences and cleared by RemoveReferences. Event handlers report errors and dirty
        /// state to it.
        /// </summary>
        private AthenaCell _sourceCell;

        /// <summary>
        /// Top-left and bottom-right corners. The loops below run from start to end inclusive, so
        /// start row and column are expected not to exceed end row and column.
        /// </summary>
        private AthenaCell _startCell = null;
        private AthenaCell _endCell = null;

        /// <summary>
        /// Set by the removal handlers; it makes Display return "#REF!" and IsCollection return
        /// false.
        /// </summary>
        private bool _isReferenceError = false;

        /// <summary>
        /// Coordinates filled by SetRelativeMode and read only by Display while _isInRelativeMode
        /// is true.
        /// </summary>
        private bool _isInRelativeMode;
        private int _relativeRow1, _relativeColumn1, _relativeRow2, _relativeColumn2;

        /// <summary>
        /// Fixed parts are drawn with a "$" and keep their absolute coordinate in SetRelativeMode.
        /// </summary>
        private bool _isRow1Fixed, _isCol1Fixed, _isRow2Fixed, _isCol2Fixed;

        private bool _isFullRow, _isFullColumn;
        /// <summary>
        /// Cursor offsets from the start cell; -1 means "before the first row/column".
        /// </summary>
        private int _rowOffset, _columnOffset;
        private AthenaReferenceCell _current;
        private bool _isIgnoreHiddenRowMode = false;
        /// <summary>
        /// -1 selects normal address text; any other value makes Display emit the index token
        /// instead.
        /// </summary>
        private int _indexMode = -1;

        /// <summary>
        /// Leaves _sourceCell null, so no events or dependencies exist until AddReferences is
        /// called.
        /// </summary>
        public AthenaReferenceRange(AthenaCell startCell, AthenaCell endCell)
        {
            this._startCell = startCell;
            this._endCell = endCell;
        }
        public AthenaReferenceRange(AthenaCell startCell, AthenaCell endCell, bool isRow1Fixed, bool isCol1Fixed, bool isRow2Fixed, bool isCol2Fixed)
        {
            this._startCell = startCell;
            this._endCell = endCell;
            this._isCol1Fixed = isCol1Fixed;
            this._isCol2Fixed = isCol2Fixed;
            this._isRow1Fixed = isRow1Fixed;
            this._isRow2Fixed = isRow2Fixed;
        }

        /// <summary>
        /// Reads fields in the exact order ToBinaryWriter writes them: sheet id, start row, start
        /// column, end row, end column, then seven booleans.
        /// </summary>
        internal AthenaReferenceRange(BinaryReader br, AthenaCell sourceCell)
        {
            _sourceCell = sourceCell;
            int sheetId = br.ReadInt32();

            // Arguments are evaluated left to right, so the first ReadInt32 is the row and the
            // second the column. Both corners are looked up on the same sheet id through the
            // source cell's provider.
            _startCell = this._sourceCell.Sheet.WorksheetProvider.GetSheet(sheetId).GetCellAt(br.ReadInt32(), br.ReadInt32());
            _endCell = this._sourceCell.Sheet.WorksheetProvider.GetSheet(sheetId).GetCellAt(br.ReadInt32(), br.ReadInt32());
            // The boolean order is error, row1, row2, col1, col2, full-row, full-column, which
            // differs from the public constructor's parameter order.
            this._isReferenceError = br.ReadBoolean();
            this._isRow1Fixed = br.ReadBoolean();
            this._isRow2Fixed = br.ReadBoolean();
            this._isCol1Fixed = br.ReadBoolean();
            this._isCol2Fixed = br.ReadBoolean();
            this._isFullRow = br.ReadBoolean();
            this._isFullColumn = br.ReadBoolean();

            // Subscribes to the same five events that RemoveReferences detaches.
            this._sourceCell.Sheet.WorksheetProvider.AthenaWorksheetRemoved += new AthenaWorksheetRemovedHandler(this.WorksheetProvider_AthenaWorksheetRemoved);
            this._startCell.Sheet.AthenaSheetRowInserted += new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowInserted);
            this._startCell.Sheet.AthenaSheetRowWillBeRemoved += new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowWillBeRemoved);
            this._startCell.Sheet.AthenaSheetColumnInserted += new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnInserted);
            this._startCell.Sheet.AthenaSheetColumnWillBeRemoved += new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnWillBeRemoved);
        }

        /// <summary>
        /// Returns this so the flags can be set in the same expression that creates the range.
        /// </summary>
        internal AthenaReferenceRange SetFullRowColumnFlags(bool isFullRow, bool isFullColumn)
        {
            this._isFullColumn = isFullColumn;
            this._isFullRow = isFullRow;
            return this;
        }


        public bool IsRow1Fixed { get { return _isRow1Fixed; } internal set { _isRow1Fixed = value; } }
        public bool IsColumn1Fixed { get { return _isCol1Fixed; } internal set { _isCol1Fixed = value; } }
        public bool IsRow2Fixed { get { return _isRow2Fixed; } internal set { _isRow2Fixed = value; } }
        public bool IsColumn2Fixed { get { return _isCol2Fixed; } internal set { _isCol2Fixed = value; } }

        public AthenaCell StartCell { get { return _startCell; } set { _startCell = value; } }
        public AthenaCell EndCell { get { return _endCell; } set { _endCell = value; } }

        public override String Display()
        {
            return Display(false);
        }

        /// <summary>
        /// Checks run in a fixed priority: reference error, relative mode, full-row flag,
        /// full-column flag, then plain corners. Example for the full-column branch: rows 4..9 with
        /// only row 1 fixed give "$5:10", because rows are shown 1-based.
        /// </summary>
        public String Display(bool ignoreReferenceError)
        {
            if (_indexMode == -1)
            {
                if (_isReferenceError && !ignoreReferenceError)
                {
                    return "#REF!";
                }
                else if (_isInRelativeMode == true)
                {
                    return _startCell.ToString(_relativeRow1, _relativeColumn1, _isRow1Fixed, _isCol1Fixed)
                         + ":" + _endCell.ToString(_relativeRow2, _relativeColumn2, _isRow2Fixed, _isCol2Fixed);
                }
                else if (this._isFullRow == true)
                {
                    // Only column letters are drawn here; ResolveColumnName receives a 1-based
                    // column number.
                    return (_isCol1Fixed ? "$" : "") + ExcelFunctions.ResolveColumnName(this._startCell.Column + 1)
                         + ":" + (_isCol2Fixed ? "$" : "") + ExcelFunctions.ResolveColumnName(this._endCell.Column + 1);
                }
                else if (this._isFullColumn == true)
                {
                    return (_isRow1Fixed ? "$" : "") + (_startCell.Row + 1)
                         + ":" + (_isRow2Fixed ? "$" : "") + (_endCell.Row + 1);
                }
                else
                {
                    return _startCell.ToString(_isRow1Fixed, _isCol1Fixed)
                         + ":" + _endCell.ToString(_isRow2Fixed, _isCol2Fixed);
                }
            }
            else
            {
                // Replaces the address with the index wrapped in two NUL characters.
                return "\0" + _indexMode + "\0";
            }
        }


        /// <summary>
        /// When the range lives on a sheet other than the one given, the result is prefixed with
        /// the range's sheet name in single quotes and "!".
        /// </summary>
        public String Display(AthenaWorksheet sheet, bool ignoreReferenceError)
        {
            if (_isReferenceError && !ignoreReferenceError)
                return "#REF!";
            else
                if (!object.ReferenceEquals(sheet, this._startCell.Sheet))
                return "'" + this._startCell.Sheet.Name + "'!" + this.Display();
            else
                return Display(ignoreReferenceError);
        }


        /// <summary>
        /// Worked example with nothing fixed: the range spans rows 1..2 and columns 1..2, the
        /// source is (0,0) and the target is (5,5). The relative rows become 6..7 and the columns
        /// 6..7. A fixed part keeps the cell's own row or column. Display uses these values until
        /// ClearRelativeMode is called.
        /// </summary>
        public void SetRelativeMode(int sourceRow, int sourceColumn, int row, int column)
        {
            if (this._isRow1Fixed == true)
                this._relativeRow1 = this._startCell.Row;
            else
                this._relativeRow1 = row + (this._startCell.Row - sourceRow);

            if (this._isCol1Fixed == true)
                this._relativeColumn1 = this._startCell.Column;
            else
                this._relativeColumn1 = column + (this._startCell.Column - sourceColumn);

            if (this._isRow2Fixed == true)
                this._relativeRow2 = this._endCell.Row;
            else
                this._relativeRow2 = row + (this._endCell.Row - sourceRow);

            if (this._isCol2Fixed == true)
                this._relativeColumn2 = this._endCell.Column;
            else
                this._relativeColumn2 = column + (this._endCell.Column - sourceColumn);
            this._isInRelativeMode = true;
        }

        public void ClearRelativeMode()
        {
            this._relativeColumn1 = 0; this._relativeRow1 = 0; this._relativeColumn2 = 0; this._relativeRow2 = 0;
            this._isInRelativeMode = false;
        }

        /// <summary>
        /// A scalar read of a range yields the error text; cell values are reached through
        /// Collection or the enumerator.
        /// </summary>
        public override object ToValue()
        {
            return "#REF!";
        }

        public override bool IsCollection
        {
            get { return !_isReferenceError; }
        }

        /// <summary>
        /// Builds a new array on every call, in row-major order with one new wrapper per cell.
        /// Example: 2 rows by 3 columns give 6 items, first row first. It ignores hidden-row mode
        /// and the cursor.
        /// </summary>
        public override Calculatable[] Collection
        {
            get
            {
                List<AthenaReferenceCell> arr = new List<AthenaReferenceCell>();
                for (int r = _startCell.Row; r <= _endCell.Row; ++r)
                {
                    for (int c = _startCell.Column; c <= _endCell.Column; ++c)
                        arr.Add(new AthenaReferenceCell(_startCell.Sheet.GetCellAt(r, c)));
                }
                return arr.ToArray();
            }
        }

        /// <summary>
        /// Resets the shared cursor to before the first cell and hands back this instance, so a
        /// second enumeration restarts the first.
        /// </summary>
        public override IEnumeratorCalculon<Calculatable> GetEnumerator()
        {
            _columnOffset = -1;
            _rowOffset = -1;
            return this;
        }

        /// <summary>
        /// Passing -1 restores normal address display.
        /// </summary>
        public void SetIndexMode(int index)
        {
            this._indexMode = index;
        }

        /// <summary>
        /// Detaches from the range's sheet and removes the source from each cell's precedents before
        /// the cells are cleared. After this call the range holds no cells, and any handler still
        /// attached would return early or fail on null.
        /// </summary>
        public void RemoveReferences(AthenaCell cell)
        {
            // Only a range with a source cell has subscriptions and precedents to undo.
            if (_sourceCell != null)
            {
                _startCell.Sheet.AthenaSheetRowInserted -= Sheet_AthenaSheetRowInserted;
                _startCell.Sheet.AthenaSheetRowWillBeRemoved -= Sheet_AthenaSheetRowWillBeRemoved;
                _startCell.Sheet.AthenaSheetColumnInserted -= Sheet_AthenaSheetColumnInserted;
                _startCell.Sheet.AthenaSheetColumnWillBeRemoved -= Sheet_AthenaSheetColumnWillBeRemoved;
                _sourceCell.Sheet.WorksheetProvider.AthenaWorksheetRemoved -= this.WorksheetProvider_AthenaWorksheetRemoved;

                // Cells come from the range's own sheet.
                for (int r = _startCell.Row; r <= _endCell.Row; r++)
                {
                    for (int c = _startCell.Column; c <= _endCell.Column; c++)
                    {
                        _startCell.Sheet.GetCellAt(r, c).RemoveAsPresedent(_sourceCell);
                    }
                }
            }
            // The fields are cleared whether or not a source was attached.
            _sourceCell = null;
            this._startCell = null;
            this._endCell = null;
        }

        /// <summary>
        /// Needs _startCell and _endCell already set. It subscribes to the range's sheet and to the
        /// source's worksheet provider, then makes the source a dependent of every cell in the
        /// block.
        /// </summary>
        public void AddReferences(AthenaCell cell)
        {
            this._sourceCell = cell;
            _startCell.Sheet.AthenaSheetRowInserted += new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowInserted);
            _startCell.Sheet.AthenaSheetRowWillBeRemoved += new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowWillBeRemoved);
            _startCell.Sheet.AthenaSheetColumnInserted += new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnInserted);
            _startCell.Sheet.AthenaSheetColumnWillBeRemoved += new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnWillBeRemoved);
            _sourceCell.Sheet.WorksheetProvider.AthenaWorksheetRemoved += new AthenaWorksheetRemovedHandler(this.WorksheetProvider_AthenaWorksheetRemoved);

            AddReferencesBetween(this._startCell.Row, this._endCell.Row, this._startCell.Column, this._endCell.Column);
        }

        void WorksheetProvider_AthenaWorksheetRemoved(AthenaWorksheet sheet)
        {
            if (_startCell == null || _endCell == null)
            {
                return;
            }
            // Only the removal of the sheet holding the range turns it into an error.
            if (object.ReferenceEquals(_startCell.Sheet, sheet))
            {
                this._isReferenceError = true;
                this._sourceCell.SetHasReferenceError();
            }
        }

        void Sheet_AthenaSheetColumnWillBeRemoved(AthenaWorksheet sheet, int column, int count)
        {
            if (_startCell == null || _endCell == null)
            {
                return;
            }
            // Only a range that lies wholly in the removed columns becomes an error; wider ranges
            // are left for the sheet to resize.
            if (_startCell.Column >= column && _endCell.Column < column + count)
            {
                this._isReferenceError = true;
                this._sourceCell.SetHasReferenceError();
            }
        }

        /// <summary>
        /// Same rule as for columns. Example: removing rows 2..6 (row 2, count 5) errors a range on
        /// rows 3..4 but not one on rows 1..4.
        /// </summary>
        void Sheet_AthenaSheetRowWillBeRemoved(AthenaWorksheet sheet, int row, int count)
        {
            if (_startCell.Row >= row && _endCell.Row < row + count)
            {
                this._isReferenceError = true;
                this._sourceCell.SetHasReferenceError();
            }
        }

        

        /// <summary>
        /// All four bounds are inclusive; each cell in the rectangle records _sourceCell as a
        /// dependent.
        /// </summary>
        private void AddReferencesBetween(int StartRow, int EndRow, int StartColumn, int EndColumn)
        {
            for (int r = StartRow; r <= EndRow; r++)
            {
                for (int c = StartColumn; c <= EndColumn; c++)
                {
                    _startCell.Sheet.GetCellAt(r, c).AddAsPresedent(_sourceCell);
                }
            }
        }

        /// <summary>
        /// Reacts only to an insert strictly inside the range. Every inserted column is registered.
        /// </summary>
        void Sheet_AthenaSheetColumnInserted(AthenaWorksheet sheet, int column, int count)
        {
            // Example: for a range on columns 2..6, inserting 2 columns at 4 registers columns 4
            // and 5. An insert at column 2 or 6 is not strictly inside, so nothing happens.
            if (_startCell.Column < column && _endCell.Column > column)
            {
                AddReferencesBetween(_startCell.Row, _endCell.Row, column, column + count - 1);
                // Marks the formula for recalculation because its block now has new cells.
                _sourceCell.FlagAsDirty();
            }
        }

        void Sheet_AthenaSheetRowInserted(AthenaWorksheet sheet, int row, int count)
        {
            // Example: for a range on rows 1..5, inserting 3 rows at 3 registers rows 3..5 across
            // the range's columns.
            if (_startCell.Row < row && _endCell.Row > row)
            {
                AddReferencesBetween(row, row + count - 1, _startCell.Column, _endCell.Column);
                _sourceCell.FlagAsDirty();
            }
        }

        public AthenaReferenceTypes ReferenceType
        {
            get { return AthenaReferenceTypes.Range; }
        }

        /// <summary>
        /// The write order must match the binary constructor. Relative mode, index mode and
        /// hidden-row mode are not written.
        /// </summary>
        public void ToBinaryWriter(BinaryWriter bw)
        {

            bw.Write(this._startCell.Sheet.SheetID);
            bw.Write(this._startCell.Row);
            bw.Write(this._startCell.Column);
            bw.Write(this._endCell.Row);
            bw.Write(this._endCell.Column);
            bw.Write(this._isReferenceError);
            bw.Write(this._isRow1Fixed);
            bw.Write(this._isRow2Fixed);
            bw.Write(this._isCol1Fixed);
            bw.Write(this._isCol2Fixed);
            bw.Write(this._isFullRow);
            bw.Write(this._isFullColumn);
        }

        #region FullEnumerator
        public Calculatable Current { get { return _current; } }
        /// <summary>
        /// Dispose sets the offsets to 0, not -1, and clears the current cell.
        /// </summary>
        public void Dispose() { _rowOffset = 0; _columnOffset = 0; _current = null; }
        object System.Collections.IEnumerator.Current { get { return _current; } }

        /// <summary>
        /// The first call turns offsets (-1,-1) into (0,0). Past the end column the cursor wraps to
        /// the next row. Example for rows 0..1 and columns 1..2: (0,1), (0,2), (1,1), (1,2), then
        /// false.
        /// </summary>
        public bool MoveNext()
        {
            if (_rowOffset == -1)
                _rowOffset = 0;

            bool res = true;
            do
            {
                res = true;
                _columnOffset++;
                if (_startCell.Column + _columnOffset > _endCell.Column)
                {
                    _columnOffset = 0;
                    _rowOffset++;
                }
                if (_startCell.Row + _rowOffset > _endCell.Row)
                {
                    _current = null;
                    return false;
                }
                // A row is skipped only if it is defined and not visible; undefined rows count as
                // visible. A hidden row is passed over one column step at a time.
                if (_isIgnoreHiddenRowMode)
                {
                    if (_startCell.Sheet.IsRowDefined(_startCell.Row + _rowOffset) == true)
                        if (_startCell.Sheet.GetRowAt(_startCell.Row + _rowOffset).IsVisible == false)
                            res = false;
                }

            } while (!res);
            _current = new AthenaReferenceCell(_startCell.Sheet.GetCellAt(_startCell.Row+_rowOffset,_startCell.Column+_columnOffset));
            return true;
        }

        /// <summary>
        /// Jumps count rows and returns to the first column; a negative count moves up. In
        /// hidden-row mode it keeps jumping by count until it reaches a visible row or leaves the
        /// range.
        /// </summary>
        public bool MoveDown(int count)
        {
            bool res = true;
            do
            {
                res = true;
                _columnOffset = 0;
                _rowOffset += count;
                if (_startCell.Row + _rowOffset > _endCell.Row || _rowOffset < 0)
                {
                    _current = null;
                    return false;
                }
                if (_isIgnoreHiddenRowMode)
                {
                    if (_startCell.Sheet.IsRowDefined(_startCell.Row + _rowOffset) == true)
                        if (_startCell.Sheet.GetRowAt(_startCell.Row + _rowOffset).IsVisible == false)
                            res = false;
                }
            } while (!res);
            _current = new AthenaReferenceCell(_startCell.Sheet.GetCellAt(_startCell.Row+_rowOffset,_startCell.Column+_columnOffset));
            return true;
        }
        /// <summary>
        /// Stays in the current row and does not check hidden rows. On failure it returns false and
        /// clears the current cell, but the column offset stays moved.
        /// </summary>
        public bool MoveAcross(int count)
        {
            if (_rowOffset == -1)
                _rowOffset = 0;
            _columnOffset += count;
            if (_startCell.Column + _columnOffset > _endCell.Column || _columnOffset<0)
            {
                _current = null;
                return false;
            }
            _current = new AthenaReferenceCell(_startCell.Sheet.GetCellAt(_startCell.Row + _rowOffset, _startCell.Column + _columnOffset));
            return true;
        }
        public override int GetEnumeratorSize
        {
            // Counts the whole rectangle, hidden rows included. Example: 3 columns by 2 rows gives
            // 6.
            get { return (_endCell.Column - _startCell.Column+1)*(_endCell.Row - _startCell.Row+1); }
        }
        public void Reset()
        {
            _rowOffset = -1;
            _columnOffset = -1;
            _current = null;
        }

        public override bool IgnoreHiddenValues
        {
            get
            {
                return _isIgnoreHiddenRowMode;
            }
            set
            {
                _isIgnoreHiddenRowMode = value;
            }
        }

        /// <summary>
        /// True before the first move and after any move that failed.
        /// </summary>
        public override bool IsEmpty
        {
            get { return (_current == null); }
        }

        #endregion

    }
}
