// Stand-in for GemBox.ExcelLite's worksheet model: sheets, rows, columns, cells, ranges, names and
// page breaks. Rows and columns are allocated from index 0 up to the highest one used, as the
// program counts on.
using System;
using System.Collections;
using System.Collections.Generic;

namespace GemBox.ExcelLite
{
    public class ExcelCell
    {
        internal ExcelCell(ExcelWorksheet sheet, int row, int column)
        {
            Worksheet = sheet;
            Row = row;
            Column = column;
        }

        internal ExcelWorksheet Worksheet { get; private set; }
        internal int Row { get; private set; }
        internal int Column { get; private set; }

        public object Value { get; set; }
        public CellStyle Style { get; internal set; } = new CellStyle();
        public bool IsStyleDefault { get { return Style.IsDefault; } }

        /// <summary>The merged area the cell lies in, or null.</summary>
        public CellRange MergedRange { get { return Worksheet.FindMergedRange(Row, Column); } }

        /// <summary>An Excel serial date (1900 system) as a date.</summary>
        public static DateTime ConvertExcelNumberToDateTime(double number)
        {
            // Serial 60 is the 29 February 1900 that never was; later serials count one day less.
            if (number < 61) number += 1;
            return new DateTime(1899, 12, 30).AddDays(number);
        }
    }

    /// <summary>
    /// A rectangle of cells; its indexer counts from its own top-left cell.
    /// </summary>
    public class CellRange
    {
        private ExcelWorksheet _sheet;

        internal CellRange(ExcelWorksheet sheet, int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            _sheet = sheet;
            FirstRowIndex = firstRow;
            FirstColumnIndex = firstColumn;
            LastRowIndex = lastRow;
            LastColumnIndex = lastColumn;
        }

        public int FirstRowIndex { get; private set; }
        public int FirstColumnIndex { get; private set; }
        public int LastRowIndex { get; private set; }
        public int LastColumnIndex { get; private set; }
        public int Height { get { return LastRowIndex - FirstRowIndex + 1; } }
        public int Width { get { return LastColumnIndex - FirstColumnIndex + 1; } }

        public ExcelCell this[int row, int column]
        {
            get { return _sheet.GetCell(FirstRowIndex + row, FirstColumnIndex + column); }
        }

        internal bool Contains(int row, int column)
        {
            return row >= FirstRowIndex && row <= LastRowIndex && column >= FirstColumnIndex && column <= LastColumnIndex;
        }
    }

    public class ExcelRow
    {
        private ExcelWorksheet _sheet;
        private int _index;

        internal ExcelRow(ExcelWorksheet sheet, int index)
        {
            _sheet = sheet;
            _index = index;
        }

        public CellRange Cells { get { return new CellRange(_sheet, _index, 0, _index, ExcelWorksheet.MaxColumn); } }
        /// <summary>
        /// Only the count is kept for each row, so this gives an array of nulls whose length is one
        /// past the highest column allocated in the row, unlike GemBox, whose collection holds the
        /// row's cells. Code here can rely on Count but not on the items.
        /// </summary>
        public ICollection AllocatedCells { get { return _sheet.AllocatedCells(_index); } }
        public int OutlineLevel { get; set; }
        /// <summary>Height in twips.</summary>
        public int Height { get; set; } = 255;
        public CellStyle Style { get; internal set; } = new CellStyle();
        public bool IsStyleDefault { get { return Style.IsDefault; } }
    }

    public class ExcelColumn
    {
        private ExcelWorksheet _sheet;
        private int _index;

        internal ExcelColumn(ExcelWorksheet sheet, int index)
        {
            _sheet = sheet;
            _index = index;
            Width = sheet.DefaultColumnWidth;
        }

        public CellRange Cells { get { return new CellRange(_sheet, 0, _index, ExcelWorksheet.MaxRow, _index); } }
        public int OutlineLevel { get; set; }
        /// <summary>Width in 1/256 of a character.</summary>
        public int Width { get; set; }
        public CellStyle Style { get; internal set; } = new CellStyle();
        public bool IsStyleDefault { get { return Style.IsDefault; } }
    }

    public class ExcelRowCollection : IEnumerable
    {
        private List<ExcelRow> _rows = new List<ExcelRow>();
        private ExcelWorksheet _sheet;

        internal ExcelRowCollection(ExcelWorksheet sheet) { _sheet = sheet; }

        public int Count { get { return _rows.Count; } }

        /// <summary>Reading a row allocates it and every row above it.</summary>
        public ExcelRow this[int index]
        {
            get
            {
                while (_rows.Count <= index) _rows.Add(new ExcelRow(_sheet, _rows.Count));
                return _rows[index];
            }
        }

        public IEnumerator GetEnumerator() { return _rows.GetEnumerator(); }
    }

    public class ExcelColumnCollection : IEnumerable
    {
        private List<ExcelColumn> _columns = new List<ExcelColumn>();
        private ExcelWorksheet _sheet;

        internal ExcelColumnCollection(ExcelWorksheet sheet) { _sheet = sheet; }

        public int Count { get { return _columns.Count; } }

        public ExcelColumn this[int index]
        {
            get
            {
                while (_columns.Count <= index) _columns.Add(new ExcelColumn(_sheet, _columns.Count));
                return _columns[index];
            }
        }

        public IEnumerator GetEnumerator() { return _columns.GetEnumerator(); }

        /// <summary>0 gives A, 25 Z, 26 AA.</summary>
        public static string ColumnIndexToName(int index)
        {
            string name = "";
            index++;
            while (index > 0)
            {
                int rest = (index - 1) % 26;
                name = (char)('A' + rest) + name;
                index = (index - 1) / 26;
            }
            return name;
        }
    }

    public class NamedRange
    {
        internal NamedRange(string name, CellRange range)
        {
            Name = name;
            Range = range;
        }

        public string Name { get; private set; }
        public CellRange Range { get; private set; }
    }

    public class NamedRangeCollection
    {
        private List<NamedRange> _ranges = new List<NamedRange>();
        internal void Add(NamedRange range) { _ranges.Add(range); }
        public int Count { get { return _ranges.Count; } }
        public NamedRange this[int index] { get { return _ranges[index]; } }
    }

    public class HorizontalPageBreak
    {
        internal HorizontalPageBreak(int row) { Row = row; }
        public int Row { get; private set; }
    }

    public class VerticalPageBreak
    {
        internal VerticalPageBreak(int column) { Column = column; }
        public int Column { get; private set; }
    }

    public class HorizontalPageBreakCollection
    {
        private List<HorizontalPageBreak> _breaks = new List<HorizontalPageBreak>();
        internal void Add(int row) { _breaks.Add(new HorizontalPageBreak(row)); }
        public int Count { get { return _breaks.Count; } }
        public HorizontalPageBreak this[int index] { get { return _breaks[index]; } }
    }

    public class VerticalPageBreakCollection
    {
        private List<VerticalPageBreak> _breaks = new List<VerticalPageBreak>();
        internal void Add(int column) { _breaks.Add(new VerticalPageBreak(column)); }
        public int Count { get { return _breaks.Count; } }
        public VerticalPageBreak this[int index] { get { return _breaks[index]; } }
    }

    public class ExcelWorksheet
    {
        internal const int MaxRow = 65535;
        internal const int MaxColumn = 255;

        private Dictionary<long, ExcelCell> _cells = new Dictionary<long, ExcelCell>();
        /// <summary>
        /// Maps a row index to one past the highest column index allocated in that row; GetCell
        /// raises it and AllocatedCells reads it.
        /// </summary>
        private Dictionary<int, int> _allocatedCells = new Dictionary<int, int>();
        private List<CellRange> _mergedRanges = new List<CellRange>();

        internal ExcelWorksheet(string name)
        {
            Name = name;
            Rows = new ExcelRowCollection(this);
            Columns = new ExcelColumnCollection(this);
            Cells = new CellRange(this, 0, 0, MaxRow, MaxColumn);
        }

        public string Name { get; set; }
        public ExcelRowCollection Rows { get; private set; }
        public ExcelColumnCollection Columns { get; private set; }
        public CellRange Cells { get; private set; }
        public NamedRangeCollection NamedRanges { get; } = new NamedRangeCollection();
        public HorizontalPageBreakCollection HorizontalPageBreaks { get; } = new HorizontalPageBreakCollection();
        public VerticalPageBreakCollection VerticalPageBreaks { get; } = new VerticalPageBreakCollection();
        /// <summary>Width in 1/256 of a character.</summary>
        public int DefaultColumnWidth { get; set; } = 8 * 256;

        /// <summary>Reading a cell allocates it, with its row and column.</summary>
        internal ExcelCell GetCell(int row, int column)
        {
            long key = ((long)row << 16) | (uint)column;
            ExcelCell cell;
            if (!_cells.TryGetValue(key, out cell))
            {
                cell = new ExcelCell(this, row, column);
                _cells[key] = cell;
                ExcelRow excelRow = Rows[row];
                ExcelColumn excelColumn = Columns[column];
                int count;
                _allocatedCells.TryGetValue(row, out count);
                if (column + 1 > count) _allocatedCells[row] = column + 1;
            }
            return cell;
        }

        internal ICollection AllocatedCells(int row)
        {
            int count;
            _allocatedCells.TryGetValue(row, out count);
            return new object[count];
        }

        internal void AddMergedRange(int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            _mergedRanges.Add(new CellRange(this, firstRow, firstColumn, lastRow, lastColumn));
        }

        internal CellRange FindMergedRange(int row, int column)
        {
            foreach (CellRange range in _mergedRanges)
                if (range.Contains(row, column)) return range;
            return null;
        }

        internal CellRange CreateRange(int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            return new CellRange(this, firstRow, firstColumn, lastRow, lastColumn);
        }
    }

    public class ExcelWorksheetCollection
    {
        private List<ExcelWorksheet> _sheets = new List<ExcelWorksheet>();
        internal void Add(ExcelWorksheet sheet) { _sheets.Add(sheet); }
        internal void Clear() { _sheets.Clear(); }
        public int Count { get { return _sheets.Count; } }
        public ExcelWorksheet this[int index] { get { return _sheets[index]; } }
    }
}
