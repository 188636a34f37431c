/*
 * Represents a formula's reference to a single worksheet cell. It reads values from the target
 * cell for the calculation engine, renders the reference as text, and marks itself as a #REF!
 * error when the target's row, column, cell or sheet is removed. AddReferences registers the
 * owning (source) cell on the target through AddAsPresedent and subscribes to sheet and provider
 * events. RemoveReferences undoes both and nulls the target, after which IsEmpty reports true.
 * SetRelativeMode changes only the displayed address for a shifted formula, not the cell that
 * values are read from, and ToBinaryWriter writes the six fields the BinaryReader constructor
 * reads back, in the same order.
 */
using System;
using System.Text;

using Agora.Athena.Datasources;

namespace Agora.Athena.References
{
	public class AthenaReferenceCell : Agora.Common.Calculon.CalculationReference, AthenaReferenceHolder
	{
        /// <summary>
        /// The referenced target cell, whose value, type and address this reference exposes.
        /// </summary>
        private AthenaCell _cell;
        /// <summary>
        /// The cell whose formula holds this reference and which is told about reference errors
        /// through SetHasReferenceError. It is null after the public constructors until
        /// AddReferences runs, and cleared again by RemoveReferences.
        /// </summary>
        private AthenaCell _sourceCell;

        /// <summary>
        /// Set by the removal handlers or read from the stream and never cleared in this class.
        /// Display shows #REF! while it is set, unless asked to ignore it.
        /// </summary>
        private bool _isReferenceError;

        /// <summary>
        /// The shifted coordinates computed by SetRelativeMode. They are used only by Display and
        /// are ignored while _isInRelativeMode is false.
        /// </summary>
        private bool _isInRelativeMode = false;
        private int _relativeRow = 0;
        private int _relativeColumn = 0;

        /// <summary>
        /// A fixed row or column keeps SetRelativeMode from shifting that coordinate, and both
        /// flags are passed to the cell's ToString for rendering.
        /// </summary>
        private bool _isRowFixed = false;
        private bool _isColFixed = false;
        private bool _isHiddenValueMode = false;

        /// <summary>
        /// Reads sheet ID, row, column and then the three flags, which must match the write order
        /// in ToBinaryWriter. The target is resolved through the source cell's worksheet provider.
        /// Only the row and column removal handlers are subscribed here; AddReferences removes and
        /// re-adds those two so that they are not doubled.
        /// </summary>
        internal AthenaReferenceCell(System.IO.BinaryReader br, AthenaCell sourceCell)
        {
            _sourceCell = sourceCell;

            int sheetID = br.ReadInt32();
            int row = br.ReadInt32();
            int column = br.ReadInt32();
            _cell = sourceCell.Sheet.WorksheetProvider.GetSheet(sheetID).GetCellAt(row, column);
            _isReferenceError = br.ReadBoolean();
            _isRowFixed = br.ReadBoolean();
            _isColFixed = br.ReadBoolean();

            _cell.Sheet.AthenaSheetColumnWillBeRemoved += new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnWillBeRemoved);
            _cell.Sheet.AthenaSheetRowWillBeRemoved += new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowWillBeRemoved);
        }

        /// <summary>
        /// Compares by row, column and sheet ID rather than by object identity, so a different
        /// AthenaCell instance at the same address counts as equal. A null argument throws on the
        /// first property access.
        /// </summary>
        public bool Equals(AthenaCell cell)
        {
            if (cell.Row != _cell.Row)
            {
                return false;
            }
            if (cell.Column != _cell.Column)
            {
                return false;
            }
            if (cell.Sheet.SheetID != _cell.Sheet.SheetID)
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// Creates an unattached reference with no source cell and no event subscriptions.
        /// AthenaReferenceNamedRange builds its enumerated cells this way.
        /// </summary>
        public AthenaReferenceCell(AthenaCell cell)
        {
            _cell = cell;
        }

        public AthenaReferenceCell(AthenaCell cell, bool isRowFixed, bool isColumnFixed)
        {
            _cell = cell;
            _isRowFixed = isRowFixed;
            _isColFixed = isColumnFixed;
        }

        /// <summary>
        /// Comes from the target cell alone; the local _isReferenceError flag does not feed into
        /// it.
        /// </summary>
        public override Agora.Common.Calculon.ErrorType ErrorType
        {
            get
            {
                return Cell.ErrorType;
            }
        }

        public bool IsRowFixed
        {
            get
            {
                return _isRowFixed;
            }
            internal set
            {
                _isRowFixed = value;
            }
        }

        public bool IsColumnFixed
        {
            get
            {
                return _isColFixed;
            }
            internal set
            {
                _isColFixed = value;
            }
        }

        public override bool IsNumberValue
        {
            get
            {
                return _cell.IsNumber;
            }
        }
		public override string Display()
		{
            return Display(false);
		}

        /// <summary>
        /// The checks run in order: reference error, then index mode, then relative mode. In index
        /// mode the address is replaced by the index wrapped in NUL characters.
        /// </summary>
        public string Display(bool ignoreReferenceError)
        {
            if (_isReferenceError && !ignoreReferenceError)
            {
                return "#REF!";
            }
            if (_indexMode==-1)
            {
                if (_isInRelativeMode)
                {
                    return _cell.ToString(_relativeRow, _relativeColumn, _isRowFixed, _isColFixed);
                }

                return _cell.ToString(_isRowFixed, _isColFixed);
            }
            return "\0" + _indexMode + "\0";
        }

        /// <summary>
        /// When the target lies on a sheet other than the given one, the sheet name is quoted and
        /// followed by '!'. For example, a target on sheet Data renders as 'Data'! followed by the
        /// address. The error check comes first, so #REF! is never given a sheet prefix.
        /// </summary>
        public string Display(AthenaWorksheet sheet, bool ignoreReferenceError)
        {
            if (_isReferenceError && !ignoreReferenceError)
            {
                return "#REF!";
            }
            if (sheet!=_cell.Sheet)
            {
                return "'" + _cell.Sheet.Name + "'!" + Display(ignoreReferenceError);
            }
            else
            {
                return Display(ignoreReferenceError);
            }
        }

		/// <summary>
		/// An unfixed coordinate keeps its original offset from the source. For example, target row
		/// 5 with source row 2 and new row 10 gives 10 + (5 - 2) = 13. A fixed coordinate keeps the
		/// target's own value.
		/// </summary>
		public void SetRelativeMode(int sourceRow, int sourceColumn, int row, int column)
		{
            if (_isRowFixed)
            {
                _relativeRow = _cell.Row;
            }
            else
            {
                _relativeRow = row + (_cell.Row - sourceRow);
            }

            if (_isColFixed)
            {
                _relativeColumn = _cell.Column;
            }
            else
            {
                _relativeColumn = column + (_cell.Column - sourceColumn);
            }
            _isInRelativeMode = true;
		}

        public void ClearRelativeMode()
        {
            _relativeColumn = 0;
            _relativeRow = 0;
            _isInRelativeMode = false;
        }

        public AthenaCell Cell
        {
            get
            {
                return _cell;
            }
        }

        public override Agora.Common.Calculon.Identities ReturnType
        {
            get
            {
                return _cell.GetValueType();
            }
        }

        public override bool IsCollection
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Numbers are returned as decimal; the cast assumes GetValue boxes a double whenever the
        /// type is Number, otherwise the unboxing throws.
        /// </summary>
        public override object ToValue()
        {
            object value = _cell.GetValue();
            Agora.Common.Calculon.Identities type = _cell.GetValueType();
            if (type == Agora.Common.Calculon.Identities.Number)
            {
                return (decimal)(double)value;
            }
            else
            {
                return value;
            }
        }

        /// <summary>
        /// Converts through double to decimal, so the result carries only double precision.
        /// </summary>
        public override decimal ToNumberValue()
        {
            return (decimal)(double)_cell.GetNumber();
        }

        public override DateTime ToDateTimeValue()
        {
            return _cell.GetDate();
        }

        public override string ToStringValue()
        {
            return _cell.GetString();
        }

        public override bool ToBooleanValue()
        {
            return _cell.GetBoolean();
        }

        /// <summary>
        /// The value -1 means not in index mode. Any other value makes Display emit the
        /// NUL-delimited index instead of the address.
        /// </summary>
        private int _indexMode = -1;
        public void SetIndexMode(int index)
        {
            _indexMode = index;
        }

        /// <summary>
        /// Unlinks the target from cell, and drops every event subscription only if a source cell
        /// was attached. The unsubscriptions go through _cell.Sheet, so they must run before _cell
        /// is set to null.
        /// </summary>
        public void RemoveReferences(AthenaCell cell)
        {
            _cell.RemoveAsPresedent(cell);
            if (_sourceCell != null)
            {
                _sourceCell.Sheet.WorksheetProvider.AthenaWorksheetRemoved -= new AthenaWorksheetRemovedHandler(WorksheetProvider_AthenaWorksheetRemoved);
                _cell.Sheet.AthenaSheetRowWillBeRemoved -= new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowWillBeRemoved);
                _cell.Sheet.AthenaCellDeleted -= new AthenaCellDeletedHandler(Sheet_AthenaCellDeleted);
                _cell.Sheet.AthenaSheetColumnWillBeRemoved -= new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnWillBeRemoved);
                _sourceCell = null;
            }
            _cell = null;
        }

        /// <summary>
        /// Must be called once per owning cell; a second call would subscribe the cell and worksheet
        /// handlers again and fire them twice.
        /// </summary>
        public void AddReferences(AthenaCell cell)
        {
            _sourceCell = cell;
            // Removing before adding keeps the row and column handlers from being subscribed twice
            // when the binary constructor already attached them.
            _cell.Sheet.AthenaSheetColumnWillBeRemoved -= new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnWillBeRemoved);
            _cell.Sheet.AthenaSheetRowWillBeRemoved -= new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowWillBeRemoved);
            _cell.Sheet.AthenaSheetColumnWillBeRemoved += new AthenaSheetColumnChangedHandler(Sheet_AthenaSheetColumnWillBeRemoved);
            _cell.Sheet.AthenaSheetRowWillBeRemoved += new AthenaSheetRowChangedHandler(Sheet_AthenaSheetRowWillBeRemoved);
            _sourceCell.Sheet.WorksheetProvider.AthenaWorksheetRemoved += new AthenaWorksheetRemovedHandler(WorksheetProvider_AthenaWorksheetRemoved);
            _cell.Sheet.AthenaCellDeleted += new AthenaCellDeletedHandler(Sheet_AthenaCellDeleted);

            _cell.AddAsPresedent(cell);
        }

        /// <summary>
        /// Every removed column, from column to column + count - 1, is compared against the target.
        /// </summary>
        void Sheet_AthenaSheetColumnWillBeRemoved(AthenaWorksheet sheet, int column, int count)
        {
            // The range check is half-open. For example, removing 3 columns starting at 4 covers
            // columns 4, 5 and 6, so a target at column 7 is not flagged.
            if (_cell.Column >= column && _cell.Column < column + count)
            {
                _isReferenceError = true;
                _sourceCell.SetHasReferenceError();
            }
        }

        /// <summary>
        /// Matches on row and column only. The handler is subscribed on the target's own sheet in
        /// AddReferences, so the sheet is implied.
        /// </summary>
        void Sheet_AthenaCellDeleted(AthenaCell cell)
        {
            if (cell != null)
            {
                if (_cell.Row == cell.Row && _cell.Column == cell.Column)
                {
                    _isReferenceError = true;
                    _sourceCell.SetHasReferenceError();
                }
            }
        }

        /// <summary>
        /// Compares sheet objects by reference, so only the removal of the target's own sheet flags
        /// an error.
        /// </summary>
        void WorksheetProvider_AthenaWorksheetRemoved(AthenaWorksheet sheet)
        {
            if (_cell.Sheet == sheet)
            {
                _isReferenceError = true;
                _sourceCell.SetHasReferenceError();
            }
        }

        /// <summary>
        /// As with columns, every removed row is checked.
        /// </summary>
        void Sheet_AthenaSheetRowWillBeRemoved(AthenaWorksheet sheet, int row, int count)
        {
            if (_cell.Row >= row && _cell.Row < row + count)
            {
                _isReferenceError = true;
                _sourceCell.SetHasReferenceError();
            }
        }

        public AthenaReferenceTypes ReferenceType
        {
            get
            {
                return AthenaReferenceTypes.Cell;
            }
        }

        /// <summary>
        /// The write order must stay in step with the BinaryReader constructor.
        /// </summary>
        public void ToBinaryWriter(System.IO.BinaryWriter bw)
        {
            bw.Write(_cell.Sheet.SheetID);
            bw.Write(_cell.Row);
            bw.Write(_cell.Column);
            bw.Write(_isReferenceError);
            bw.Write(_isRowFixed);
            bw.Write(_isColFixed);
        }

        public override bool IgnoreHiddenValues
        {
            get
            {
                return _isHiddenValueMode;
            }
            set
            {
                _isHiddenValueMode = value;
            }
        }

        /// <summary>
        /// A null target (after RemoveReferences) and a cell the sheet does not define both count
        /// as empty. Otherwise the result comes from the cell's IsBlankFormula.
        /// </summary>
        public override bool IsEmpty
        {
            get
            {
                if (_cell == null)
                {
                    return true;
                }

                if (!_cell.Sheet.IsCellDefined(_cell.Row, Cell.Column))
                {
                    return true;
                }
                return _cell.IsBlankFormula;
            }
        }
    }
}
