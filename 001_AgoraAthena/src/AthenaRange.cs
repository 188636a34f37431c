/*
 * Describes a rectangular block of spreadsheet cells on one sheet by its first and last row and
 * column indices, with a lock flag for each edge that ToString renders as a dollar sign. Ranges
 * come from the constructors, or from TryParse, which passes text to
 * ExcelFunctions.TryResolveCellReference. ToString goes back to text through
 * ExcelFunctions.ResolveColumnName, printing each stored index plus one. The isRange flag is
 * computed from the bounds when a range is built or parsed, and it steers both ToArray and
 * ToString.
 */
using Agora.Common.ExcelNumberFormat;

namespace Agora.Athena
{
    public struct AthenaRange
    {
        /// <summary>
        /// First row.
        /// </summary>
        public int Row1;
        /// <summary>
        /// Second row.
        /// </summary>
        public int Row2;
        /// <summary>
        /// First column.
        /// </summary>
        public int Col1;
        /// <summary>
        /// Second column.
        /// </summary>
        public int Col2;

        /// <summary>
        /// Lock flags only affect ToString output, where each set flag puts a dollar sign before
        /// its column name or row number; Contains and IsEqual ignore them.
        /// </summary>
        public bool Row1Locked;
        public bool Row2Locked;
        public bool Col1Locked;
        public bool Col2Locked;
        /// <summary>
        /// Computed once from the bounds, so code that edits the public bounds directly must update
        /// it as well.
        /// </summary>
        public bool isRange;

        /// <summary>
        /// IsEqual compares this value, but Contains does not look at it.
        /// </summary>
        public int SheetID;

        /// <summary>
        /// Both counts assume the first bound is not above the second; for rows 2 to 5, RowCount is
        /// 5 - 2 + 1 = 4, and for a single cell each count is 1.
        /// </summary>
        public int RowCount => Row2 - Row1 + 1;
        public int ColumnCount => Col2 - Col1 + 1;

        /// <summary>
        /// Sentinel with sheet, row and column all -1; its RowCount and ColumnCount are still 1.
        /// </summary>
        public static AthenaRange Empty = new AthenaRange(-1, -1, -1);

        /// <summary>
        /// Returns true if range1 contains range2.
        /// </summary>
        public static bool Contains(AthenaRange range1, AthenaRange range2)
        {
            // Inclusive on every edge, so a range contains itself; sheet IDs are not compared.
            if (range2.Col1 >= range1.Col1 && range2.Col2 <= range1.Col2 && range2.Row1 >= range1.Row1 && range2.Row2 <= range1.Row2) return true;
            return false;
        }


        /// <summary>
        /// Parses a textual value (such as A1:F4) into an athenarange.
        /// </summary>
        public static bool TryParse(string cellRange, out AthenaRange range)
        {
            // Starting from default gives SheetID 0 and all-false flags, and the out arguments
            // write straight into the fields, so SheetID stays 0 after a successful parse.
            range = new AthenaRange();
            if (ExcelFunctions.TryResolveCellReference(cellRange, out range.Row1, out range.Col1, out range.Row2, out range.Col2, out range.Row1Locked, out range.Col1Locked, out range.Row2Locked, out range.Col2Locked))
            {
                range.isRange = range.Row1 != range.Row2 || range.Col2 != range.Col1;
                return true;
            }

            return false;
        }
        public override bool Equals(object obj)
        {
            return IsEqual(this, (AthenaRange)obj);
        }
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
        public static bool IsEqual(AthenaRange range1, AthenaRange range2)
        {
            // Compares the sheet and the four bounds only, so a locked and an unlocked reference
            // to the same cell on one sheet are equal.
            return range1.SheetID == range2.SheetID && range1.Col1 == range2.Col1 && range1.Col2 == range2.Col2 && range1.Row1 == range2.Row1 && range1.Row2 == range2.Row2;
        }


        /// <summary>
        /// Constructs a single cell primary range.
        /// </summary>
        public AthenaRange(int ID, int row, int col)
        {
            this.Row1Locked = false;
            this.Row2Locked = false;
            this.Col1Locked = false;
            this.Col2Locked = false;
            this.Row1 = row;
            this.Row2 = row;
            this.Col1 = col;
            this.Col2 = col;
            this.isRange = false;
            this.SheetID = ID;
        }
        /// <summary>
        /// Constructs a single cell primary range.
        /// </summary>
        public AthenaRange(int ID, int row, int col, bool rowLocked, bool colLocked)
        {
            this.Row1Locked = rowLocked;
            this.Row2Locked = rowLocked;
            this.Col1Locked = colLocked;
            this.Col2Locked = colLocked;
            this.Row1 = row;
            this.Row2 = row;
            this.Col1 = col;
            this.Col2 = col;
            this.isRange = false;
            this.SheetID = ID;
        }

        /// <summary>
        /// Constructs a multi-cell primary range
        /// </summary>
        public AthenaRange(int ID, int row1, int col1, int row2, int col2)
        {
            this.Row1Locked = false;
            this.Row2Locked = false;
            this.Col1Locked = false;
            this.Col2Locked = false;
            this.Row1 = row1;
            this.Row2 = row2;
            this.Col1 = col1;
            this.Col2 = col2;
            // False only when both rows and both columns match, as in row1 = row2 = 3 and col1 =
            // col2 = 4.
            this.isRange = row1 != row2 || col2 != col1;
            this.SheetID = ID;
        }
        /// <summary>
        /// Constructs a multi-cell primary range
        /// </summary>
        public AthenaRange(int ID, int row1, int col1, int row2, int col2, bool row1Locked, bool col1Locked, bool row2Locked, bool col2Locked)
        {
            this.Row1Locked = row1Locked;
            this.Row2Locked = row2Locked;
            this.Col1Locked = col1Locked;
            this.Col2Locked = col2Locked;
            this.Row1 = row1;
            this.Row2 = row2;
            this.Col1 = col1;
            this.Col2 = col2;
            this.isRange = row1 != row2 || col2 != col1;
            this.SheetID = ID;
        }

        /// <summary>
        /// Converts this instance to an array.
        /// </summary>
        public AthenaRange[] ToArray()
        {
            if (!this.isRange)
            {
                // A single cell returns itself, keeping its lock flags.
                return new AthenaRange[] { this };
            }
            else
            {
                // Cells are produced row by row, so rows 0 to 1 and columns 0 to 2 give 6 entries
                // ordered (0,0), (0,1), (0,2), (1,0), (1,1), (1,2); each new cell has no lock
                // flags.
                AthenaRange[] Arr = new AthenaRange[(this.Row2 - this.Row1 + 1) * (this.Col2 - this.Col1 + 1)];
                int I = 0;
                for (int x = this.Row1; x <= this.Row2; x++)
                {
                    for (int y = this.Col1; y <= this.Col2; y++)
                    {
                        Arr[I] = new AthenaRange(this.SheetID, x, y, x, y);
                        I++;
                    }
                }
                return Arr;
            }
        }

        public override string ToString()
        {
            if (this.isRange)
            {
                // Each index is printed plus one, so row 0 prints as 1 and column 0 is named by
                // ResolveColumnName(1).
                return (this.Col1Locked ? "$" : "") + ExcelFunctions.ResolveColumnName(this.Col1 + 1) + (this.Row1Locked ? "$" : "") + (this.Row1 + 1) + ":" + (this.Col2Locked ? "$" : "") + ExcelFunctions.ResolveColumnName(this.Col2 + 1) + (this.Row2Locked ? "$" : "") + (this.Row2 + 1);
            }
            else
                return (this.Col1Locked ? "$" : "") + ExcelFunctions.ResolveColumnName(this.Col1 + 1) + (this.Row1Locked ? "$" : "") + (this.Row1 + 1);

        }
    }
}
