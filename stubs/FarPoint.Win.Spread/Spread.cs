// Stand-in for the FarPoint Spread for Windows Forms control: an in-memory grid of sheets with
// cells, headers, spans, sizes, visibility and page breaks. It draws nothing and reads no Spread
// files.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    public class StyleInfo
    {
        public Font Font { get; set; } = new Font("Arial", 8.25f);
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Empty;
        public ICellType CellType { get; set; } = new GeneralCellType();
    }

    public class Cell
    {
        private object _value;
        private string _text;

        public object Value
        {
            get { return _value; }
            set { _value = value; _text = null; }
        }

        /// <summary>The value as text, unless text was set of its own.</summary>
        public string Text
        {
            get { return _text ?? (_value == null ? "" : Convert.ToString(_value)); }
            set { _text = value; }
        }

        public Font Font { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public CellHorizontalAlignment HorizontalAlignment { get; set; }
        public CellVerticalAlignment VerticalAlignment { get; set; }
        public IBorder Border { get; set; }
        public ICellType CellType { get; set; }

        internal Cell Clone()
        {
            return (Cell)MemberwiseClone();
        }
    }

    public class Row
    {
        public int Height { get; set; } = 20;
        public bool Visible { get; set; } = true;
        public bool PageBreak { get; set; }
        public string Label { get; set; } = "";
    }

    public class Column
    {
        public int Width { get; set; } = 60;
        public bool Visible { get; set; } = true;
        public bool PageBreak { get; set; }
        public string Label { get; set; } = "";
        public Font Font { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public CellHorizontalAlignment HorizontalAlignment { get; set; }
        public CellVerticalAlignment VerticalAlignment { get; set; }
    }

    public class CellRange
    {
        public CellRange(int row, int column, int rowCount, int columnCount)
        {
            Row = row;
            Column = column;
            RowCount = rowCount;
            ColumnCount = columnCount;
        }

        public int Row { get; private set; }
        public int Column { get; private set; }
        public int RowCount { get; private set; }
        public int ColumnCount { get; private set; }

        internal bool Contains(int row, int column)
        {
            return row >= Row && row < Row + RowCount && column >= Column && column < Column + ColumnCount;
        }
    }

    /// <summary>A grid of cells addressed by row and column, made on first use.</summary>
    public class Cells
    {
        private Dictionary<long, Cell> _cells = new Dictionary<long, Cell>();

        public Cell this[int row, int column]
        {
            get
            {
                long key = ((long)row << 32) | (uint)column;
                Cell cell;
                if (!_cells.TryGetValue(key, out cell))
                {
                    cell = new Cell();
                    _cells[key] = cell;
                }
                return cell;
            }
        }

        internal void Set(int row, int column, Cell cell)
        {
            _cells[((long)row << 32) | (uint)column] = cell;
        }

        internal IEnumerable<KeyValuePair<long, Cell>> All { get { return _cells; } }

        internal void Clear() { _cells.Clear(); }
    }

    public class Rows
    {
        private Dictionary<int, Row> _rows = new Dictionary<int, Row>();
        public Row this[int index]
        {
            get
            {
                Row row;
                if (!_rows.TryGetValue(index, out row)) { row = new Row(); _rows[index] = row; }
                return row;
            }
        }
    }

    public class Columns
    {
        private Dictionary<int, Column> _columns = new Dictionary<int, Column>();
        public Column this[int index]
        {
            get
            {
                Column column;
                if (!_columns.TryGetValue(index, out column)) { column = new Column(); _columns[index] = column; }
                return column;
            }
        }
    }

    /// <summary>A row or column header area: its own cells, rows and columns.</summary>
    public class Header
    {
        public Cells Cells { get; } = new Cells();
        public Rows Rows { get; } = new Rows();
        public Columns Columns { get; } = new Columns();
        /// <summary>The header row (or column) that shows the automatic labels; -1 for the last.</summary>
        public int AutoTextIndex { get; set; } = -1;
        /// <summary>Header rows of the column header (columns of the row header).</summary>
        public int RowCount { get; set; } = 1;
    }

    /// <summary>Colours and font of the grid's text tips.</summary>
    public class TipAppearance
    {
        public Color BackColor { get; set; } = SystemColors.Info;
        public Color ForeColor { get; set; } = SystemColors.InfoText;
        public Font Font { get; set; }
    }

    public class GridLine
    {
        public Color Color { get; set; } = Color.FromArgb(208, 215, 229);
    }

    public class SheetView : System.ComponentModel.ISupportInitialize
    {
        private List<CellRange> _spans = new List<CellRange>();
        private List<CellRange> _selections = new List<CellRange>();

        public ReferenceStyle ReferenceStyle { get; set; } = ReferenceStyle.A1;
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Back to an empty sheet of the default size.</summary>
        public void Reset()
        {
            Cells.Clear();
            ColumnHeader.Cells.Clear();
            RowHeader.Cells.Clear();
            _spans.Clear();
            _selections.Clear();
            RowCount = 500;
            ColumnCount = 26;
        }

        public void SetValue(int row, int column, object value) { Cells[row, column].Value = value; }

        public void AddSelection(int row, int column, int rowCount, int columnCount)
        {
            _selections.Add(new CellRange(row, column, rowCount, columnCount));
        }

        public void ClearSelection() { _selections.Clear(); }

        /// <summary>Puts the selected cells on the clipboard as tab-separated lines.</summary>
        public void ClipboardCopy()
        {
            var text = new System.Text.StringBuilder();
            foreach (CellRange range in _selections)
                for (int r = range.Row; r < range.Row + range.RowCount && r < RowCount; r++)
                {
                    var values = new List<string>();
                    for (int c = range.Column; c < range.Column + range.ColumnCount && c < ColumnCount; c++)
                        values.Add(Convert.ToString(Cells[r, c].Value));
                    text.Append(string.Join("\t", values)).Append("\r\n");
                }
            if (text.Length > 0) Clipboard.SetText(text.ToString());
        }

        public string SheetName { get; set; } = "Sheet1";
        public int RowCount { get; set; } = 500;
        public int ColumnCount { get; set; } = 26;
        public Cells Cells { get; } = new Cells();
        public Rows Rows { get; } = new Rows();
        public Columns Columns { get; } = new Columns();
        public Header RowHeader { get; } = new Header();
        public Header ColumnHeader { get; } = new Header();
        public bool RowHeaderVisible { get; set; } = true;
        public bool ColumnHeaderVisible { get; set; } = true;
        public int RowHeaderColumnCount { get; set; } = 1;
        public int ColumnHeaderRowCount { get; set; } = 1;
        public StyleInfo DefaultStyle { get; } = new StyleInfo();
        public GridLine HorizontalGridLine { get; } = new GridLine();
        public GridLine VerticalGridLine { get; } = new GridLine();

        public int GetRowHeight(int row) { return Rows[row].Height; }
        public int GetColumnWidth(int column) { return Columns[column].Width; }
        public bool GetRowVisible(int row) { return Rows[row].Visible; }
        public bool GetColumnVisible(int column) { return Columns[column].Visible; }
        public bool GetRowPageBreak(int row) { return Rows[row].PageBreak; }
        public bool GetColumnPageBreak(int column) { return Columns[column].PageBreak; }

        public void AddSpanCell(int row, int column, int rowCount, int columnCount)
        {
            _spans.RemoveAll(s => s.Row == row && s.Column == column);
            _spans.Add(new CellRange(row, column, rowCount, columnCount));
        }

        /// <summary>The span that holds the cell, or null.</summary>
        public CellRange GetSpanCell(int row, int column)
        {
            foreach (CellRange span in _spans)
                if (span.Contains(row, column)) return span;
            return null;
        }

        /// <summary>Copies cells from one place to another, their values and formats.</summary>
        public void CopyRange(int fromRow, int fromColumn, int toRow, int toColumn, int rowCount, int columnCount, bool dataOnly)
        {
            for (int r = 0; r < rowCount; r++)
                for (int c = 0; c < columnCount; c++)
                {
                    Cell source = Cells[fromRow + r, fromColumn + c];
                    if (dataOnly)
                        Cells[toRow + r, toColumn + c].Value = source.Value;
                    else
                        Cells.Set(toRow + r, toColumn + c, source.Clone());
                }
        }

        /// <summary>The last row (or -1) that holds a value.</summary>
        public int GetLastNonEmptyRow(NonEmptyItemFlag flag)
        {
            int last = -1;
            foreach (KeyValuePair<long, Cell> cell in Cells.All)
                if (cell.Value.Value != null) last = Math.Max(last, (int)(cell.Key >> 32));
            return last;
        }

        /// <summary>The last column (or -1) that holds a value.</summary>
        public int GetLastNonEmptyColumn(NonEmptyItemFlag flag)
        {
            int last = -1;
            foreach (KeyValuePair<long, Cell> cell in Cells.All)
                if (cell.Value.Value != null) last = Math.Max(last, (int)(cell.Key & 0xFFFFFFFF));
            return last;
        }
    }

    public class SheetViewCollection : IEnumerable
    {
        private List<SheetView> _sheets = new List<SheetView>();
        public int Count { get { return _sheets.Count; } }
        public SheetView this[int index] { get { return _sheets[index]; } }
        public void Add(SheetView sheet) { _sheets.Add(sheet); }
        public void AddRange(SheetView[] sheets) { _sheets.AddRange(sheets); }
        public IEnumerator GetEnumerator() { return _sheets.GetEnumerator(); }
    }

    public class FpSpread : Control, System.ComponentModel.ISupportInitialize
    {
        public SheetViewCollection Sheets { get; } = new SheetViewCollection();
        public TipAppearance TextTipAppearance { get; set; } = new TipAppearance();
        public int ActiveSheetIndex { get; set; }
        public SheetView ActiveSheet { get { return Sheets[ActiveSheetIndex]; } }
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Empties every sheet.</summary>
        public void Reset()
        {
            foreach (SheetView sheet in Sheets) sheet.Reset();
        }

        /// <summary>The stand-in has no printer: printing does nothing.</summary>
        public void PrintSheet(int sheet) { }

        /// <summary>The stand-in writes no Excel files.</summary>
        public bool SaveExcel(string fileName, FarPoint.Excel.ExcelSaveFlags flags)
        {
            throw new NotSupportedException("The FarPoint Spread stand-in writes no Excel files.");
        }

        /// <summary>The stand-in writes no Spread files.</summary>
        public void Save(string fileName, bool dataOnly)
        {
            throw new NotSupportedException("The FarPoint Spread stand-in writes no Spread files.");
        }

        /// <summary>
        /// The stand-in reads no Spread files: it reports that the file was not loaded.
        /// </summary>
        public bool Open(string fileName)
        {
            return false;
        }
    }
}
