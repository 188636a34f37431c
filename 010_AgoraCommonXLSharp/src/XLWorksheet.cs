/*
 * Models one worksheet owned by a workbook: its cells, rows, columns, merged ranges, drawing
 * objects, charts, comments, validations and named ranges, plus bounds and settings. The
 * collections are created with the sheet and exposed by reference, so callers fill them directly
 * while the bounds and Escher data are set only inside the assembly. Two pairs of methods turn a
 * fractional row or column anchor into a position by summing row heights or column widths and
 * dividing by a fixed constant.
 */
using System;
using System.Collections.Generic;

using Agora.Common.XLSharp.Read.Records.Escher;
using Agora.Common.XLSharp.XLDrawings;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp
{
    public class XLWorksheet
    {
        private WorksheetType _type;
        private string _name = "";
        private XLWorksheetSettings _settings = new XLWorksheetSettings();

        private int _firstRow;
        private int _lastRow;

        private int _firstColumn;
        private int _lastColumn;

        /// <summary>
        /// Divisor applied to summed column widths in GetLocationXFromAnchor; RowSizeConversion
        /// does the same for row heights.
        /// </summary>
        private const double ColumnSizeConversion = 36.50;
        private const double RowSizeConversion = 15.0;

        private XLCells _cells;
        private XLColumns _columns = new XLColumns();
        private XLRows _rows = new XLRows();

        private XLWorkbook _book;
        private XLMergeCellsStore _mergedCells = new XLMergeCellsStore();

        private List<XLShape> _shapes = new List<XLShape>();
        private List<XLTextbox> _textboxes = new List<XLTextbox>();
        private List<XLImage> _images = new List<XLImage>();
        private List<XLCellComment> _cellComments = new List<XLCellComment>();

        private List<XLChart> _charts = new List<XLChart>();

        private EscherBaseRecord _localEscherData;

        private List<XLDataValidation> _dataValidations = new List<XLDataValidation>();

        private XLNamedRanges _namedRanges = new XLNamedRanges();

        private int _tabIndex;

        /// <summary>
        /// Created only inside the assembly; the tab index and visibility are fixed here, and
        /// visibility is stored in the settings object.
        /// </summary>
        internal XLWorksheet(WorksheetType type, string name, XLWorkbook book, XLVisibilityFlags visibility,
            int tabIndex)
        {
            _type = type;
            _name = name;
            _book = book;
            // Built here rather than in a field initializer because XLCells needs this sheet, and
            // field initializers cannot reference this.
            _cells = new XLCells(this);
            _settings.Visibility = visibility;
            _tabIndex = tabIndex;
        }

        public XLNamedRanges NamedRanges { get { return _namedRanges; } }
        public List<XLDataValidation> DataValidations { get { return _dataValidations; } }
        public int TabIndex { get { return _tabIndex; } }
        public List<XLChart> Charts { get { return _charts; } }
        public List<XLCellComment> CellComments { get { return _cellComments; } }
        public List<XLImage> Images { get { return _images; } }
        public List<XLShape> Shapes { get { return _shapes; } }
        public List<XLTextbox> Textboxes { get { return _textboxes; } }
        public EscherBaseRecord LocalEscherData { get { return _localEscherData; } internal set { _localEscherData = value; } }
        public XLWorkbook Workbook { get { return _book; } }
        public XLMergeCellsStore MergedCells { get { return _mergedCells; } }
        internal XLCells Cells { get { return _cells; } }
        internal XLRows Rows { get { return _rows; } }
        internal XLColumns Columns { get { return _columns; } }

        public int LastRow { get { return _lastRow; } internal set { _lastRow = value; } }
        public int LastColumn { get { return _lastColumn; } internal set { _lastColumn = value; } }
        public int FirstRow { get { return _firstRow; } internal set { _firstRow = value; } }
        public int FirstColumn { get { return _firstColumn; } internal set { _firstColumn = value; } }

        public XLWorksheetSettings Settings { get { return _settings; } }

        public WorksheetType Type { get { return _type; } }
        public string Name { get { return _name; } }

        public bool IsCellDefined(int row, int column)
        {
            return _cells.IsDefined(row, column);
        }
        public XLCell GetCell(int row, int column)
        {
            return _cells[row, column];
        }
        /// <summary>
        /// Initalize is called on the column collection before every lookup, and GetRow does the
        /// same for rows.
        /// </summary>
        public XLColumn GetColumn(int column)
        {
            _columns.Initalize();
            return _columns[column];
        }
        public XLRow GetRow(int row)
        {
            _rows.Initalize();
            return _rows[row];
        }

        /// <summary>
        /// Measures from row 0; the two-argument overload can start from a later row.
        /// </summary>
        public int GetLocationYFromAnchor(double rowPos)
        {
            return this.GetLocationYFromAnchor(rowPos, 0);
        }
        /// <summary>
        /// The integer part of rowPos picks the anchor row and the remainder is the fraction of
        /// that row's height added. A row before it counts only if visible or at an outline level
        /// above 0. For example, rowPos 2.5 with rows 300 high from row 0 gives 300 + 300 + 150 =
        /// 750, and 750 / 15 = 50. If startRow is not below the anchor row, only the fraction of
        /// that row is added.
        /// </summary>
        public int GetLocationYFromAnchor(double rowPos, int startRow)
        {
            int loc = 0;
            int row = (int)rowPos;
            double rowPart = rowPos - row;

            XLRow xlRw = null;
            for (int r = startRow; r < row; r++)
            {
                xlRw = GetRow(r);
                if (!xlRw.IsHidden || xlRw.OutlineLevel > 0)
                {
                    loc += xlRw.Height;
                }
            }

            xlRw = GetRow(row);
            // The fraction is truncated to an int before being added, and the final division
            // truncates again.
            loc += (int)(xlRw.Height * rowPart);

            return (int)(loc / RowSizeConversion);
        }

        public int GetLocationXFromAnchor(double colPos)
        {
            return this.GetLocationXFromAnchor(colPos, 0);
        }
        /// <summary>
        /// Same method as the Y version applied to column widths: colPos 1.5 with columns 730 wide
        /// gives 730 + 365 = 1095, and 1095 / 36.5 = 30.
        /// </summary>
        public int GetLocationXFromAnchor(double colPos, int startColumn)
        {
            int loc = 0;
            int col = (int)colPos;
            double colPart = colPos - col;

            XLColumn xlCol = null;
            for (int c = startColumn; c < col; c++)
            {
                xlCol = GetColumn(c);
                if (!xlCol.IsHidden || xlCol.OutlineLevel > 0)
                {
                    loc += xlCol.Width;
                }
            }

            xlCol = GetColumn(col);
            loc += (int)(xlCol.Width * colPart);

            return (int)(loc / ColumnSizeConversion);
        }

    }
}
