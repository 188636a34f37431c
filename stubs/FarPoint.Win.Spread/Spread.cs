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
            // Text here is the value passed through Convert.ToString, whatever the cell type.
            // Spread formats Text by the cell type, so a currency or percent cell can read
            // differently there than here.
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
        public object Tag { get; set; }
        /// <summary>The cell type used while the cell is edited.</summary>
        public ICellType Editor { get; set; }

        internal SheetView Sheet;
        internal int RowIndex, ColumnIndex;
        public Row Row { get { return Sheet != null ? Sheet.Rows[RowIndex] : new Row { Index = RowIndex }; } }
        public Column Column { get { return Sheet != null ? Sheet.Columns[ColumnIndex] : new Column { Index = ColumnIndex }; } }

        internal Cell Clone()
        {
            return (Cell)MemberwiseClone();
        }
    }

    public class Row
    {
        internal SheetView Sheet;
        public int Index { get; internal set; }
        public ICellType CellType { get; set; }

        /// <summary>The height that shows every line of the row's texts.</summary>
        public float GetPreferredHeight()
        {
            // The height is estimated from the cell with the most line breaks, times the default
            // style font's height plus 2, plus 4. For example, three lines in a font 13 pixels
            // high give 3 × 15 + 4 = 49. Cell fonts, wrapping and cell types are ignored, whereas
            // Spread measures the rendered cells.
            if (Sheet == null) return Height;
            int Lines = 1;
            for (int c = 0; c < Sheet.ColumnCount; c++)
                Lines = Math.Max(Lines, Sheet.Cells[Index, c].Text.Split('\n').Length);
            return Lines * (Sheet.DefaultStyle.Font.Height + 2) + 4;
        }

        /// <summary>Takes the row out of its sheet; the rows below move up.</summary>
        public void Remove() { if (Sheet != null) Sheet.RemoveRows(Index, 1); }

        public float Height { get; set; } = 20;
        public bool Visible { get; set; } = true;
        public bool PageBreak { get; set; }
        public string Label { get; set; } = "";
    }

    public class Column
    {
        internal SheetView Sheet;
        public int Index { get; internal set; }
        public ICellType CellType { get; set; }
        public bool AllowAutoSort { get; set; }
        public FarPoint.Win.Spread.Model.SortIndicator SortIndicator { get; set; }

        /// <summary>The width that shows the column's longest text and its header.</summary>
        public float GetPreferredWidth()
        {
            // Each line of every cell's text and the label is measured with the column's font, or
            // the default style font, and 6 is added. Cell fonts and cell-type formats are
            // ignored, unlike Spread, which sizes the rendered cells.
            if (Sheet == null) return Width;
            Font Font = this.Font ?? Sheet.DefaultStyle.Font;
            int Widest = TextRenderer.MeasureText(Label ?? "", Font).Width;
            for (int r = 0; r < Sheet.RowCount; r++)
                foreach (var Line in Sheet.Cells[r, Index].Text.Split('\n'))
                    Widest = Math.Max(Widest, TextRenderer.MeasureText(Line, Font).Width);
            return Widest + 6;
        }

        public float Width { get; set; } = 60;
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
        internal SheetView Sheet;

        public Cell this[int row, int column]
        {
            get
            {
                long key = ((long)row << 32) | (uint)column;
                Cell cell;
                if (!_cells.TryGetValue(key, out cell))
                {
                    cell = new Cell { Sheet = Sheet, RowIndex = row, ColumnIndex = column };
                    _cells[key] = cell;
                }
                return cell;
            }
        }

        internal void Set(int row, int column, Cell cell)
        {
            cell.RowIndex = row; cell.ColumnIndex = column;
            _cells[((long)row << 32) | (uint)column] = cell;
        }

        /// <summary>Drops the cells of the rows and moves the rows below up.</summary>
        internal void RemoveRows(int row, int count)
        {
            var Moved = new Dictionary<long, Cell>();
            foreach (var Item in _cells)
            {
                int r = (int)(Item.Key >> 32), c = (int)(Item.Key & 0xFFFFFFFF);
                if (r >= row && r < row + count) continue;
                if (r >= row + count) { r -= count; Item.Value.RowIndex = r; }
                Moved[((long)r << 32) | (uint)c] = Item.Value;
            }
            _cells = Moved;
        }

        internal IEnumerable<KeyValuePair<long, Cell>> All { get { return _cells; } }

        internal void Clear() { _cells.Clear(); }
    }

    public class Rows
    {
        private Dictionary<int, Row> _rows = new Dictionary<int, Row>();
        internal SheetView Sheet;
        internal Header Header;
        public Row this[int index]
        {
            get
            {
                Row row;
                if (!_rows.TryGetValue(index, out row)) { row = new Row { Sheet = Sheet, Index = index }; _rows[index] = row; }
                return row;
            }
        }

        /// <summary>The sheet's (or header's) row count.</summary>
        public int Count
        {
            get { return Sheet != null ? Sheet.RowCount : Header != null ? Header.RowCount : _rows.Count; }
            set { if (Sheet != null) Sheet.RowCount = value; else if (Header != null) Header.RowCount = value; }
        }

        internal void Remove(int index, int count)
        {
            var Moved = new Dictionary<int, Row>();
            foreach (var Item in _rows)
            {
                if (Item.Key >= index && Item.Key < index + count) continue;
                int i = Item.Key >= index + count ? Item.Key - count : Item.Key;
                Item.Value.Index = i;
                Moved[i] = Item.Value;
            }
            _rows = Moved;
        }
    }

    public class Columns
    {
        private Dictionary<int, Column> _columns = new Dictionary<int, Column>();
        internal SheetView Sheet;
        internal Header Header;
        public Column this[int index]
        {
            get
            {
                Column column;
                if (!_columns.TryGetValue(index, out column)) { column = new Column { Sheet = Sheet, Index = index }; _columns[index] = column; }
                return column;
            }
        }

        /// <summary>The sheet's (or header's) column count.</summary>
        public int Count
        {
            get { return Sheet != null ? Sheet.ColumnCount : Header != null ? Header.ColumnCount : _columns.Count; }
            set { if (Sheet != null) Sheet.ColumnCount = value; else if (Header != null) Header.ColumnCount = value; }
        }
    }

    /// <summary>A row or column header area: its own cells, rows and columns.</summary>
    public class Header
    {
        public Header() { Rows.Header = this; Columns.Header = this; }
        public Cells Cells { get; } = new Cells();
        public Rows Rows { get; } = new Rows();
        public Columns Columns { get; } = new Columns();
        /// <summary>Header columns of the row header (rows of the column header).</summary>
        public int ColumnCount { get; set; } = 1;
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

        public SheetView() { Cells.Sheet = this; Rows.Sheet = this; Columns.Sheet = this; }

        public int ActiveRowIndex { get; set; }
        public int ActiveColumnIndex { get; set; }
        public Cell ActiveCell { get { return Cells[ActiveRowIndex, ActiveColumnIndex]; } }
        public Row ActiveRow { get { return Rows[ActiveRowIndex]; } }
        public int FrozenColumnCount { get; set; }
        public FarPoint.Win.Spread.Model.SelectionPolicy SelectionPolicy { get; set; }
        public int SelectionCount { get { return _selections.Count; } }
        public CellRange GetSelection(int index) { return _selections[index]; }
        public CellRange[] GetSelections() { return _selections.ToArray(); }

        internal void RemoveRows(int row, int count)
        {
            Cells.RemoveRows(row, count);
            Rows.Remove(row, count);
            RowCount = Math.Max(0, RowCount - count);
        }

        /// <summary>Back to an empty sheet of the default size.</summary>
        public void Reset()
        {
            // Only cells, header cells, spans, selections and the two counts go back to their
            // defaults. Row and Column objects keep their heights, widths, visibility, labels and
            // page breaks, DefaultStyle keeps its font and colours, and the active cell stays.
            // Spread's Reset returns the whole sheet to its defaults.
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
        /// <summary>
        /// These are kept apart from RowHeader.ColumnCount, and ColumnHeaderRowCount from
        /// ColumnHeader.RowCount, so setting one leaves the other as it was. In Spread each pair is
        /// the same setting.
        /// </summary>
        public int RowHeaderColumnCount { get; set; } = 1;
        public int ColumnHeaderRowCount { get; set; } = 1;
        public StyleInfo DefaultStyle { get; } = new StyleInfo();
        public GridLine HorizontalGridLine { get; } = new GridLine();
        public GridLine VerticalGridLine { get; } = new GridLine();

        public int GetRowHeight(int row) { return (int)Rows[row].Height; }
        public int GetColumnWidth(int column) { return (int)Columns[column].Width; }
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
            // The flag is ignored: only a cell whose Value is not null counts. Spread also counts
            // styles or tags when the flag asks for them.
            int last = -1;
            foreach (KeyValuePair<long, Cell> cell in Cells.All)
                if (cell.Value.Value != null) last = Math.Max(last, (int)(cell.Key >> 32));
            return last;
        }

        /// <summary>The last column (or -1) that holds a value.</summary>
        public int GetLastNonEmptyColumn(NonEmptyItemFlag flag)
        {
            // As for rows, the flag is ignored and only non-null values count.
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
        public SplitBoxPolicy ColumnSplitBoxPolicy { get; set; }
        public SplitBoxPolicy RowSplitBoxPolicy { get; set; }
        public SelectionBlockOptions SelectionBlockOptions { get; set; }

        private bool _EditMode;
        /// <summary>Starting or ending the edit of the active cell raises EditModeOn or EditModeOff.</summary>
        public bool EditMode
        {
            get { return _EditMode; }
            set
            {
                if (_EditMode == value) return;
                _EditMode = value;
                if (value) OnEditModeOn(EventArgs.Empty); else OnEditModeOff(EventArgs.Empty);
            }
        }

        private readonly Dictionary<InputMapMode, InputMap> _InputMaps = new Dictionary<InputMapMode, InputMap>();
        public InputMap GetInputMap(InputMapMode mode)
        {
            InputMap Map;
            if (!_InputMaps.TryGetValue(mode, out Map)) { Map = new InputMap(); _InputMaps[mode] = Map; }
            return Map;
        }

        /// <summary>The cell under a point of the active sheet, laid out from the top left by
        /// header, column widths and row heights; -1 where the point is on a header.</summary>
        public CellRange GetCellFromPixel(int rowViewportIndex, int columnViewportIndex, int x, int y)
        {
            // The viewport indexes and any scrolling are ignored, and hidden rows and columns
            // still take up their height and width. Spread lays out only the visible ones, from
            // the scrolled position. For example, with a row header 40 wide and columns 60 wide, x
            // = 130 falls in column 1, which spans 100 to 160.
            SheetView Sheet = ActiveSheet;
            int Column = -1, Row = -1;
            float Left = Sheet.RowHeaderVisible ? Sheet.RowHeader.Columns[0].Width : 0;
            for (int c = 0; c < Sheet.ColumnCount && x >= Left; c++) { if (x < Left + Sheet.Columns[c].Width) { Column = c; break; } Left += Sheet.Columns[c].Width; }
            float Top = Sheet.ColumnHeaderVisible ? Sheet.ColumnHeader.Rows[0].Height : 0;
            for (int r = 0; r < Sheet.RowCount && y >= Top; r++) { if (y < Top + Sheet.Rows[r].Height) { Row = r; break; } Top += Sheet.Rows[r].Height; }
            return new CellRange(Row, Column, 1, 1);
        }

        public Rectangle GetCellRectangle(int rowViewportIndex, int columnViewportIndex, int row, int column)
        {
            // This uses the same layout as GetCellFromPixel: no viewport, no scrolling, and hidden
            // rows and columns are counted. Spread places the cell in the scrolled, visible
            // layout.
            SheetView Sheet = ActiveSheet;
            float Left = Sheet.RowHeaderVisible ? Sheet.RowHeader.Columns[0].Width : 0;
            for (int c = 0; c < column; c++) Left += Sheet.Columns[c].Width;
            float Top = Sheet.ColumnHeaderVisible ? Sheet.ColumnHeader.Rows[0].Height : 0;
            for (int r = 0; r < row; r++) Top += Sheet.Rows[r].Height;
            return new Rectangle((int)Left, (int)Top, (int)Sheet.Columns[Math.Max(column, 0)].Width, (int)Sheet.Rows[Math.Max(row, 0)].Height);
        }
        public void BeginInit() { }
        public void EndInit() { }

        // The grid's user events; the stand-in draws no cells, so only the host's calls raise them.
        public event CellClickEventHandler CellClick;
        public event CellClickEventHandler CellDoubleClick;
        public event ColumnWidthChangedEventHandler ColumnWidthChanged;
        public event EventHandler EditModeOn;
        public event EventHandler EditModeOff;

        protected virtual void OnCellClick(CellClickEventArgs e) { CellClick?.Invoke(this, e); }
        protected virtual void OnCellDoubleClick(CellClickEventArgs e) { CellDoubleClick?.Invoke(this, e); }
        protected virtual void OnColumnWidthChanged(ColumnWidthChangedEventArgs e) { ColumnWidthChanged?.Invoke(this, e); }
        protected virtual void OnEditModeOn(EventArgs e) { EditModeOn?.Invoke(this, e); }
        protected virtual void OnEditModeOff(EventArgs e) { EditModeOff?.Invoke(this, e); }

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

    public delegate void CellClickEventHandler(object sender, CellClickEventArgs e);
    public delegate void ColumnWidthChangedEventHandler(object sender, ColumnWidthChangedEventArgs e);

    public class CellClickEventArgs : EventArgs
    {
        public CellClickEventArgs(int row, int column, bool columnHeader) { Row = row; Column = column; ColumnHeader = columnHeader; }
        public int Row { get; private set; }
        public int Column { get; private set; }
        public bool ColumnHeader { get; private set; }
    }

    public class ColumnWidthChangedEventArgs : EventArgs
    {
        public ColumnWidthChangedEventArgs(params ColumnWidthChangeExtents[] columns) { ColumnList = columns; }
        public ColumnWidthChangeExtents[] ColumnList { get; private set; }
    }

    public class ColumnWidthChangeExtents
    {
        public ColumnWidthChangeExtents(int firstColumn, int lastColumn) { FirstColumn = firstColumn; LastColumn = lastColumn; }
        public int FirstColumn { get; private set; }
        public int LastColumn { get; private set; }
    }

    public enum SplitBoxPolicy { AsNeeded, Always, Never }
    [Flags] public enum SelectionBlockOptions { None = 0, Cells = 1, Rows = 2, Columns = 4, Sheet = 8 }
    public enum InputMapMode { WhenFocused, WhenAncestorOfFocused }

    public class Keystroke
    {
        public Keystroke(Keys keyCode, Keys modifiers) { KeyCode = keyCode; Modifiers = modifiers; }
        public Keys KeyCode { get; private set; }
        public Keys Modifiers { get; private set; }
    }

    /// <summary>The grid's actions that a key can be mapped to.</summary>
    public static class SpreadActions
    {
        public static readonly object StartEditing = "StartEditing";
    }

    /// <summary>Keys mapped to grid actions.</summary>
    public class InputMap
    {
        private readonly Dictionary<Keys, object> _Actions = new Dictionary<Keys, object>();
        public void Put(Keystroke keystroke, object action) { _Actions[keystroke.KeyCode | keystroke.Modifiers] = action; }
        public object Get(Keystroke keystroke) { object Action; return _Actions.TryGetValue(keystroke.KeyCode | keystroke.Modifiers, out Action) ? Action : null; }
    }
}
