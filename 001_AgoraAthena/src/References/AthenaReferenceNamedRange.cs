/*
 * Represents a formula's reference to a named range, looked up by name through an
 * AthenaNamedRangeProvider. The name can resolve to several AthenaNamedRange entries. Scalar use
 * reads the first cell of the first range. Collection use returns the instance itself as the
 * enumerator, which walks cells row by row and range by range and wraps each cell in a new
 * AthenaReferenceCell. CheckIsCollection computes the collection status lazily and caches it.
 * AddReferences registers the source cell on every cell of the ranges and listens for the name's
 * removal, which sets a #REF! error; RemoveReferences reverses both.
 */
using System;
using System.Collections.Generic;

using Agora.Athena.Datasources;

namespace Agora.Athena.References
{
	public class AthenaReferenceNamedRange:Agora.Common.Calculon.CalculationReference, AthenaReferenceHolder, Agora.Common.Calculon.IEnumeratorCalculon<Agora.Common.Calculon.Calculatable>, IEnumerator<Agora.Common.Calculon.Calculatable>, IDisposable, System.Collections.IEnumerator
	{
        private string _name;
        private AthenaNamedRangeProvider _namedRangeProvider;

        private bool _isReferenceError;
        
        /// <summary>
        /// Caches the value type found by the last ToValue. Until ToValue runs, ReturnType reports
        /// Unknown.
        /// </summary>
        private Agora.Common.Calculon.Identities _rtType = Agora.Common.Calculon.Identities.Unknown;
        private AthenaCell _sourceCell = null;


        /// <summary>
        /// _isCollection is set when there are several ranges, or when a single range reports
        /// IsRange. _isMultiCollection means more than one range, which MoveDown and MoveAcross
        /// reject. Both flags are meaningful only after CheckIsCollection has set
        /// _checkedForCollection.
        /// </summary>
        private bool _isCollection = false;
        private bool _isMultiCollection = false;
        private bool _ignoreHiddenValues = false;
        private bool _checkedForCollection = false;
        /// <summary>
        /// Reads the name and then the error flag, the same order ToBinaryWriter writes them. The
        /// removal handler is attached to the source sheet's own NamedRangeProvider, not to the
        /// namedRangeProvider argument.
        /// </summary>
        internal AthenaReferenceNamedRange(System.IO.BinaryReader br, AthenaCell sourceCell, AthenaNamedRangeProvider namedRangeProvider)
        {
            _sourceCell = sourceCell;
            _namedRangeProvider = namedRangeProvider;
            _name = br.ReadString();
            _isReferenceError = br.ReadBoolean();

            _sourceCell.Sheet.NamedRangeProvider.AthenaNamedRangeRemoved+=new AthenaNamedRangeRemovedHandler(NamedRangeProvider_AthenaNamedRangeRemoved);

        }

        public AthenaReferenceNamedRange(string name, AthenaNamedRangeProvider namedRangeProvider)
        {
            _name = name;
            _namedRangeProvider = namedRangeProvider;
        }

        /// <summary>
        /// The check runs once per instance, and later calls return the cached flags. With a single
        /// range the flag comes from nrs[0].IsRange; an empty lookup result makes that index throw
        /// IndexOutOfRangeException.
        /// </summary>
        private void CheckIsCollection()
        {
            if (_checkedForCollection)
            {
                return;
            }
            _checkedForCollection = true;
            AthenaNamedRange[] nrs = GetRanges();
            if (nrs.Length > 1)
            {
                _isCollection = true;
                _isMultiCollection = true;
            }
            else
            {
                _isCollection = nrs[0].IsRange;
            }
        }

        public string Name
        {
            get
            {
                return _name;
            }
        }

        public override string Display()
        {
            return Display(false);
        }

        /// <summary>
        /// Index mode is checked before the reference error, unlike in the cell reference, so an
        /// indexed named range never renders as #REF!.
        /// </summary>
        public string Display(bool ignoreReferenceError)
        {
            if (_indexMode == -1)
            {
                if (_isReferenceError && !ignoreReferenceError)
                {
                    return "#REF!";
                }
                return _name;
            }
            else
            {
                return "\0" + _indexMode + "\0";
            }
        }

        /// <summary>
        /// The sheet is ignored because names are rendered without any sheet prefix.
        /// </summary>
        public string Display(AthenaWorksheet sheet, bool ignoreReferenceError)
        {
            return Display(ignoreReferenceError);
        }

        public override bool IsCollection
        {
            get
            {
                CheckIsCollection();

                return _isCollection;
            }
        }

        /// <summary>
        /// Reads _isCollection without calling CheckIsCollection. It reflects collection status
        /// only after IsCollection or GetEnumerator has run; before that it falls through to
        /// _rtType.
        /// </summary>
        public override Agora.Common.Calculon.Identities ReturnType
        {
            get
            {
                if (_isCollection)
                {
                    return Agora.Common.Calculon.Identities.Unknown;
                }

                return _rtType;
            }
        }

        /// <summary>
        /// Also stores the cell's value type in _rtType, which ReturnType reports afterwards.
        /// Numbers are unboxed as double and then converted to decimal.
        /// </summary>
        public override object ToValue()
        {
            AthenaCell cell = GetFirstCell();
            
            object value = cell.GetValue();
            _rtType = cell.GetValueType();
            Agora.Common.Calculon.Identities type = _rtType;
            if (type == Agora.Common.Calculon.Identities.Number)
            {
                return (decimal)(double)value;
            }
            else
            {
                return value;
            }
        }

        public AthenaNamedRange[] GetRanges()
        {
            return _namedRangeProvider.GetNamedRange(_name);
        }

        /// <summary>
        /// Fetches the cell from the first range's start-cell sheet by row and column, rather than
        /// returning StartCell itself.
        /// </summary>
        public AthenaCell GetFirstCell()
        {
            AthenaNamedRange[] namedRanges = _namedRangeProvider.GetNamedRange(_name);
            return namedRanges[0].StartCell.Sheet.GetCellAt(namedRanges[0].StartCell.Row, namedRanges[0].StartCell.Column);
        }

        /// <summary>
        /// Expands every range into its cells in row-major order. For example, a range from row 1,
        /// column 2 to row 2, column 3 yields (1,2), (1,3), (2,2) and (2,3). Each range's cells
        /// come from the sheet of its start cell.
        /// </summary>
        private List<AthenaCell> GetCells()
        {
            List<AthenaCell> cells = new List<AthenaCell>();
            AthenaNamedRange[] namedRanges = _namedRangeProvider.GetNamedRange(_name);
            for (int i = 0; i < namedRanges.Length; i++)
            {
                for (int x = namedRanges[i].StartCell.Row; x <= namedRanges[i].EndCell.Row; x++)
                {
                    for (int y = namedRanges[i].StartCell.Column; y <= namedRanges[i].EndCell.Column; y++)
                    {
                        cells.Add(namedRanges[i].StartCell.Sheet.GetCellAt(x, y));
                    }
                }
            }
            return cells;
        }

        /// <summary>
        /// Depends only on this reference's own flag and is not taken from the cells of the range.
        /// </summary>
        public override Agora.Common.Calculon.ErrorType ErrorType
        {
            get
            {
                if (!_isReferenceError)
                {
                    return Agora.Common.Calculon.ErrorType.None;
                }
                else
                {
                    return Agora.Common.Calculon.ErrorType.Reference;
                }
            }
        }

        /// <summary>
        /// Returns the instance itself, so one reference supports one enumeration at a time. The
        /// range array is fetched and stored in _enuRanges at this point.
        /// </summary>
        public override Agora.Common.Calculon.IEnumeratorCalculon<Agora.Common.Calculon.Calculatable> GetEnumerator()
        {
            CheckIsCollection();
            Reset();
            _enuRanges = GetRanges();
            return this;
        }

        /// <summary>
        /// Sums the cell counts of all ranges; a range spanning columns 2 to 4 and rows 1 to 5 adds
        /// 3 × 5 = 15. If no enumeration has been set up yet, it prepares one the same way
        /// GetEnumerator does, which resets the cursor.
        /// </summary>
        public override int GetEnumeratorSize
        {
            get
            {
                if (_enuRanges == null)
                {
                    CheckIsCollection();
                    Reset();
                    _enuRanges = GetRanges();
                }

                int returnValue = 0;
                for (int i = 0; i < _enuRanges.Length; i++)
                {
                    returnValue += (_enuRanges[i].EndCell.Column - _enuRanges[i].StartCell.Column + 1) * (_enuRanges[i].EndCell.Row - _enuRanges[i].StartCell.Row + 1);
                }

                return returnValue;
            }
        }

        /// <summary>
        /// The value -1 means not in index mode. Any other value makes Display emit the
        /// NUL-delimited index instead of the name.
        /// </summary>
        private int _indexMode = -1;
        public void SetIndexMode(int index)
        {
            _indexMode = index;
        }

        /// <summary>
        /// GetCells looks the ranges up through _namedRangeProvider, so it must run before the
        /// provider is nulled. The event unsubscription happens only if a source cell was attached.
        /// </summary>
        public void RemoveReferences(AthenaCell cell)
        {
            List<AthenaCell> cells = GetCells();
            for (int i = 0; i < cells.Count; i++)
            {
                cells[i].RemoveAsPresedent(cell);
            }

            if (_sourceCell != null)
            {
                _sourceCell.Sheet.NamedRangeProvider.AthenaNamedRangeRemoved -= new AthenaNamedRangeRemovedHandler(NamedRangeProvider_AthenaNamedRangeRemoved);
            }
            _sourceCell = null;
            _namedRangeProvider = null;
        }

        /// <summary>
        /// Every cell of every range gets the source cell registered through AddAsPresedent, so the
        /// work grows with the total size of the ranges.
        /// </summary>
        public void AddReferences(AthenaCell cell)
        {
            _sourceCell = cell;
            _sourceCell.Sheet.NamedRangeProvider.AthenaNamedRangeRemoved += new AthenaNamedRangeRemovedHandler(NamedRangeProvider_AthenaNamedRangeRemoved);
            List<AthenaCell> cells = GetCells();
            for (int i = 0; i < cells.Count; i++)
            {
                cells[i].AddAsPresedent(cell);
            }
        }

        /// <summary>
        /// Uses exact, case-sensitive string equality against the stored name.
        /// </summary>
        void NamedRangeProvider_AthenaNamedRangeRemoved(string name)
        {
            if (name == _name)
            {
                _isReferenceError = true;
                _sourceCell.SetHasReferenceError();
            }
        }

		/// <summary>
		/// Has no effect, because a named range is displayed by name and carries no address to
		/// shift.
		/// </summary>
		public void SetRelativeMode(int sourceRow, int sourceColumn, int row, int column)
		{
		}

        public void ClearRelativeMode()
        {
        }

        /// <summary>
        /// In collection mode it tests the cell under the enumerator's current cursor, so the
        /// answer depends on the enumeration position. Otherwise it tests the first cell.
        /// </summary>
        public override bool IsEmpty
        {
            get
            {
                if (_isCollection)
                {
                    return _enuRanges[_enuRangeIndex].GetCellAt(_enuRowIndex, _enuColumnIndex).IsBlankFormula;
                }
                return GetFirstCell().IsBlankFormula;
            }
        }

        public AthenaReferenceTypes ReferenceType
        {
            get
            {
                return AthenaReferenceTypes.NamedRange;
            }
        }

        public void ToBinaryWriter(System.IO.BinaryWriter bw)
        {
            bw.Write(_name);
            bw.Write(_isReferenceError);
        }

        #region Enumerator
        /// <summary>
        /// Enumerator cursor state. Indices of -1 mean the cursor is before the first element, and
        /// _enuCurrent wraps the cell at the cursor in a new AthenaReferenceCell.
        /// </summary>
        private AthenaReferenceCell _enuCurrent = null;
        private AthenaNamedRange[] _enuRanges = null;
        private int _enuRangeIndex = -1;
        private int _enuRowIndex = -1;
        private int _enuColumnIndex = -1;

        public override bool IgnoreHiddenValues
        {
            get
            {
                return _ignoreHiddenValues;
            }
            set
            {
                _ignoreHiddenValues = value;
            }
        }

        /// <summary>
        /// Moves the row by count and sets the column back to -1, so that a following MoveAcross(1)
        /// lands on column 0; it also clears Current. After Reset, MoveDown(1) gives row 0. The
        /// method uses only the first range and returns false once the row reaches that range's
        /// RowCount.
        /// </summary>
        public bool MoveDown(int count)
        {
            _enuRangeIndex = 0;
            if (_isMultiCollection)
            {
                throw new Exception("Multiple Ranges Are Not Supported");
            }

            _enuRowIndex += count;
            _enuColumnIndex = -1;
            _enuCurrent = null;
            if (_enuRowIndex >= _enuRanges[_enuRangeIndex].RowCount)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Moves the column by count within the current row, as set by MoveDown. On success Current
        /// wraps the cell at that position; past ColumnCount it returns false and clears Current.
        /// </summary>
        public bool MoveAcross(int count)
        {
            _enuRangeIndex = 0;
            if (_isMultiCollection)
            {
                throw new Exception("Multiple Ranges Are Not Supported");
            }

            _enuColumnIndex += count;
            if (_enuColumnIndex >= _enuRanges[_enuRangeIndex].ColumnCount)
            {
                _enuCurrent = null;
                return false;
            }
            _enuCurrent = new AthenaReferenceCell(_enuRanges[_enuRangeIndex].GetCellAt(_enuRowIndex, _enuColumnIndex));
            return true;
        }

        /// <summary>
        /// Steps one column, then wraps to column 0 of the next row, then to row 0, column 0 of the
        /// next range. The first call after Reset turns every -1 index into 0. For example, a 2×2
        /// range yields (0,0), (0,1), (1,0), (1,1) and then false.
        /// </summary>
        public bool MoveNext()
        {
			_enuColumnIndex++;
			if (_enuRowIndex == -1)
			{
				_enuRowIndex = 0;
			}
			if (_enuRangeIndex == -1)
			{
				_enuRangeIndex = 0;
			}

            if (_enuColumnIndex < _enuRanges[_enuRangeIndex].ColumnCount)
            {
                _enuCurrent = new AthenaReferenceCell(_enuRanges[_enuRangeIndex].GetCellAt(_enuRowIndex, _enuColumnIndex));
                return true;
            }

            _enuRowIndex++;
            _enuColumnIndex = 0;

            if (_enuRowIndex < _enuRanges[_enuRangeIndex].RowCount)
            {
                _enuCurrent = new AthenaReferenceCell(_enuRanges[_enuRangeIndex].GetCellAt(_enuRowIndex, _enuColumnIndex));
                return true;
            }

            _enuRangeIndex++;
            _enuRowIndex = 0;
            _enuColumnIndex = 0;
            if (_enuRangeIndex < _enuRanges.Length)
            {
                _enuCurrent = new AthenaReferenceCell(_enuRanges[_enuRangeIndex].GetCellAt(_enuRowIndex, _enuColumnIndex));
                return true;
            }

            _enuCurrent = null;
            return false;
        }

        /// <summary>
        /// Null before the first successful move and after enumeration ends.
        /// </summary>
        public Agora.Common.Calculon.Calculatable Current
        {
            get
            {
                return _enuCurrent;
            }
        }

        /// <summary>
        /// Also drops _enuRanges, so a later GetEnumeratorSize fetches the ranges again.
        /// </summary>
        public void Dispose()
        {
            Reset();
            _enuRanges = null;
        }

        object System.Collections.IEnumerator.Current
        {
            get
            {
                return _enuCurrent;
            }
        }

        /// <summary>
        /// Leaves _enuRanges in place, so MoveNext after Reset walks the same ranges again.
        /// </summary>
        public void Reset()
        {
            _enuCurrent = null;
            _enuColumnIndex = -1;
            _enuRangeIndex = -1;
            _enuRowIndex = -1;
        }
        #endregion
    }
}
