/*
 * Describes a rectangular block of cells between a start cell and an end cell, with flags for
 * whole-row or whole-column selections. Its size, single-cell check, offset lookups and
 * sheet-qualified text are all derived from those two cells.
 */
using System;
using Agora.Athena.Datasources;

namespace Agora.Athena
{
    public struct AthenaNamedRange
    {
        public AthenaCell StartCell;
        public AthenaCell EndCell;
        public bool IsFullRowSelection;
        public bool IsFullColumnSelection;

        public AthenaNamedRange(AthenaCell startCell, AthenaCell endCell)
        {
            this.StartCell = startCell;
            this.EndCell = endCell;
            IsFullRowSelection = false;
            IsFullColumnSelection = false;
        }

        public AthenaNamedRange(AthenaCell startCell, AthenaCell endCell, bool isFullRowSelection, bool isFullColumnSelection)
        {
            this.StartCell = startCell;
            this.EndCell = endCell;
            IsFullColumnSelection = isFullColumnSelection;
            IsFullRowSelection = isFullRowSelection;
        }

        /// <summary>
        /// The offsets are added to the start cell's row and column, and the cell is looked up on
        /// the start cell's sheet. The result is not limited to the end cell.
        /// </summary>
        public AthenaCell GetCellAt(int offsetRow, int offsetColumn)
        {
            return StartCell.Sheet.GetCellAt(StartCell.Row + offsetRow, StartCell.Column + offsetColumn);
        }

        public int RowCount
        {
            get
            {
                // The count is inclusive: a start row of 3 and an end row of 5 give 3 rows.
                // ColumnCount works the same way.
                return (EndCell.Row - StartCell.Row) + 1;
            }
        }

        public int ColumnCount
        {
            get
            {
                return (EndCell.Column - StartCell.Column) + 1;
            }
        }

        public bool IsRange
        {
            get
            {
                return (StartCell != EndCell);
            }
        }

        public override string ToString()
        {
            // A sheet name with a space is wrapped in single quotes, as in 'My Sheet'!start:end;
            // otherwise the name is written bare.
            if (StartCell.Sheet.Name.IndexOf(' ') == -1)
            {
                return StartCell.Sheet.Name + "!" + StartCell.ToString() + ":" + EndCell.ToString();
            }
            else
            {
                return "'" + StartCell.Sheet.Name + "'!" + StartCell.ToString() + ":" + EndCell.ToString() ;
            }
       }
    }
}
