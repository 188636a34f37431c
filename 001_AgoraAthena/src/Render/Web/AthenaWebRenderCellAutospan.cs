/*
 * Works out how far one cell's content may spill across neighbouring columns in web rendering,
 * then turns that into a CSS class name and an inline style string. The main constructor qualifies
 * a cell from its value type, its wrap style and any merge. Merged cells take their spread from
 * the merge counts. Other cells scan their row for the nearest non-blank cell on the side or sides
 * their horizontal alignment needs. From those stops it derives span counts, a div width, a
 * negative left margin and clip edges. The results go into the CellStyle when one is given, and
 * remain readable through the properties and GetOverflowStyle.
 */
using System;
using System.Drawing;
using System.Text;

using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Athena.Render.Web;
using Agora.Common.Calculon;

namespace Agora.Athena.Render.Web
{
    public class AthenaWebRenderCellAutospan
    {

        /// <summary>
        /// Column of the nearest non-blank neighbour to the right/left, or one beyond the scan
        /// limit. It starts as the cell's own column.
        /// </summary>
        private int _NextValueLeft;
        private int _NextValueRight;
        /// <summary>
        /// Ensure each neighbour scan runs at most once.
        /// </summary>
        private bool _NextValueLeftInitialised;
        private bool _NextValueRightInitialised;
        /// <summary>
        /// Number of empty columns the content spills over on each side.
        /// </summary>
        private int _AutoSpanLeft;
        private int _AutoSpanRight;
        private AthenaAlignments _AlignmentType = AthenaAlignments.Auto;
        /// <summary>
        /// Built up piece by piece, e.g. ".c5w2h3" for a merge, or ".c5N" plus "r3" for a
        /// near-aligned cell spilling 3 columns right.
        /// </summary>
        private string _AutospanClassName = "";
        /// <summary>
        /// Pixel values; zero makes the matching property fall back to "100%" or an empty string.
        /// </summary>
        private int _DivWidth;
        private int _DivHeight;
        private int _DivMarginLeft;
        private int _DivMarginRight;
        private int _DivClipRight;
        private int _DivClipLeft;

        public AthenaWebRenderCellAutospan() { }

        public AthenaWebRenderCellAutospan(
            AthenaWebRenderHelper RenderHelper,
            AthenaCell Cell,
            int r,
            int c,
            AthenaWebRenderStylesheetCell CellStyle,
            bool IsDebug
        )
            : this(
                RenderHelper.CurrentWB,
                RenderHelper.CurrentWS,
                RenderHelper.Page,
                Cell,
                r,
                c,
                CellStyle,
                IsDebug
            )
        {
            // Runs after the main constructor, so both next-value fields end up equal to c.
            _NextValueRight =
            _NextValueLeft =
            c;
        }

        public AthenaWebRenderCellAutospan(
            AthenaWorkbook CurrentWB,
            AthenaWorksheet CurrentWS,
            AthenaPage Page,
            AthenaCell Cell,
            int r,
            int c,
            AthenaWebRenderStylesheetCell CellStyle,
            bool IsDebug
        )
        {
            // A cell qualifies if it is non-blank, not a string and not wrapped, or if it is
            // merged at all. String and wrapped cells only qualify through a merge. A cell that
            // does not qualify keeps every default.
            if ((Cell != null) && (((Cell.IsBlankFormula != true) && ((Cell.GetValueType() != Identities.String) && (CurrentWB.FormatManager.Styles[Cell.Style].Wrap != true))) || (((CellStyle != null) && (CellStyle.MergedRows > 0)) || ((CellStyle != null) && (CellStyle.MergedCols > 0)))))
            {
                if (CellStyle != null)
                {
                    this._AlignmentType = CellStyle.HorizontalAlignment;
                }
                else
                {
                    this._AlignmentType = AthenaWebRenderStylesheetCell.CheckHorizontalAlignment(CurrentWS, CurrentWB.FormatManager.Styles[Cell.Style].HorizontalAlignment, r, c);
                }

               

                this._NextValueRight =
                this._NextValueLeft =
                    c;
                this._AutospanClassName = ".c" + c;

                bool IsMerged = ((CellStyle != null) && ((CellStyle.MergedCols > 0) || (CellStyle.MergedRows > 0)));

                // A merged cell takes its right stop from the merge width without scanning.
                // Setting both flags stops NextValueLeft/NextValueRight from scanning later.
                if ((CellStyle != null) && (IsMerged == true))
                {
                    if (CellStyle.MergedCols > 0)
                    {
                        this._NextValueRight = this._NextValueRight + CellStyle.MergedCols;
                        this._AutospanClassName = this._AutospanClassName + "w" + CellStyle.MergedCols;
                    }
                    this._NextValueRightInitialised =
                        this._NextValueLeftInitialised =
                            true;
                    // Height is set only for merges of two or more rows. Example: 3 rows starting
                    // at row 4 give the height of rows 4..6.
                    if (CellStyle.MergedRows > 1)
                    {
                        this._DivHeight = AthenaWorksheet.GetRowRangeHeight(CurrentWS, Cell.Row, Cell.Row + CellStyle.MergedRows - 1);
                        this._AutospanClassName = this._AutospanClassName + "h" + CellStyle.MergedRows;
                    }
                }
                else
                {
                    // Near and Center scan right, Far and Center scan left; any other alignment
                    // scans neither way.
                    if (((_AlignmentType == AthenaAlignments.Near) || (_AlignmentType == AthenaAlignments.Center)) == true)
                    {
                        InitNextValueRight(Cell, Page, CurrentWB);
                    }

                    if (_AlignmentType == AthenaAlignments.Far || _AlignmentType == AthenaAlignments.Center)
                    {
                        InitNextValueLeft(Cell, Page, CurrentWB);
                    }

                    // Appends the first letter of the alignment's name.
                    this._AutospanClassName += this.AlignmentType.ToString().Substring(0, 1);
                }

                // Example: a cell in column 3 whose next value is in column 7 spans 3 columns
                // (4..6). The span is clamped so c plus the span stays within the last column
                // index.
                if (this._NextValueRight > Cell.Column + 1)
                {
                    this._AutoSpanRight = this._NextValueRight - Cell.Column - 1;
                    if (this._AutoSpanRight + c >= CurrentWS.ColumnCount)
                    {
                        this._AutoSpanRight = CurrentWS.ColumnCount - 1 - c;
                    }
                    this._AutospanClassName += "r" + this._AutoSpanRight;
                }

                // Example: a cell in column 5 whose next value to the left is in column 1 spans 3
                // columns (2..4). An adjacent neighbour gives no span.
                if (this._NextValueLeft < Cell.Column - 1)
                {
                    this._AutoSpanLeft = Cell.Column - this._NextValueLeft - 1;
                    this._AutospanClassName += "l" + this._AutoSpanLeft;
                }

                // For centred text, the div is its own column plus twice the wider spill side
                // (once if merged), so the text can stay centred. Example unmerged: own width 50,
                // right spill 40, left spill 0. Width is 50+80=130, margin-left -40, clip right
                // 130, clip left 38.
                if (this.AlignmentType == AthenaAlignments.Center)
                {
                    int AutospanWidthRight = AthenaWorksheet.GetColumnRangeWidth(CurrentWS, Cell.Column + 1, Cell.Column + this._AutoSpanRight) - 1;
                    if (AutospanWidthRight < 0) AutospanWidthRight = 0;
                    int AutospanWidthLeft = AthenaWorksheet.GetColumnRangeWidth(CurrentWS, Cell.Column - this._AutoSpanLeft, Cell.Column - 1) - 1;
                    if (AutospanWidthLeft < 0) AutospanWidthLeft = 0;
                    this._DivWidth = AthenaWorksheet.GetColumnRangeWidth(CurrentWS, Cell.Column)
                        + (((AutospanWidthRight > AutospanWidthLeft) ? AutospanWidthRight : AutospanWidthLeft) * ((IsMerged == true) ? 1 : 2));
                    if (IsMerged == false)
                    {
                        this._DivMarginLeft = (this._DivWidth - AthenaWorksheet.GetColumnRangeWidth(CurrentWS, Cell.Column, Cell.Column)) / 2 * -1;
                    }
                    if (AutospanWidthRight > AutospanWidthLeft)
                    {
                        this._DivClipRight = this._DivWidth;
                        if (IsMerged == false)
                        {
                            this._DivClipLeft = AutospanWidthRight - AutospanWidthLeft - 2;
                        }
                    }
                    else
                    {
                        // When the left side is wider, the right clip edge is pulled in by the
                        // difference between the two sides.
                        this._DivClipRight = this._DivWidth - (AutospanWidthLeft - AutospanWidthRight);
                        this._DivClipLeft = 0;
                    }
                }
                else
                {
                    // Otherwise the div covers every column from the left span to the right span,
                    // minus one pixel.
                    this._DivWidth = AthenaWorksheet.GetColumnRangeWidth(CurrentWS, c - this._AutoSpanLeft, c + this._AutoSpanRight) - 1;
                    if (this.AutoSpanLeft > 0 && IsMerged == false)
                    {
                        // The negative left margin shifts the div back over the left-spilled
                        // columns, so it starts at the first spilled column.
                        this._DivMarginLeft = (AthenaWorksheet.GetColumnRangeWidth(CurrentWS, c - this._AutoSpanLeft, c + ((this.AlignmentType != AthenaAlignments.Center) ? this._AutoSpanRight : 0) - 1)
                            - 1 - ((this.AlignmentType == AthenaAlignments.Center) ? CurrentWS.GetColumnWidthAt(Cell.Column) - 2: 0)) * -1;
                    }

                    this._DivClipRight = this._DivWidth;
                }

                // Hands the class name and the style string to the cell's stylesheet entry.
                if (CellStyle != null)
                {
                    CellStyle.CellDivStyleStr2ClassName = this._AutospanClassName;
                    CellStyle.CellDivStyleStr2Append(GetOverflowStyle(IsDebug));
                }
            }
        }




        /// <summary>
        /// Lazy accessor: the scan runs only if neither the constructor nor a merge has already set
        /// the value.
        /// </summary>
        public int NextValueLeft(AthenaCell Cell, AthenaPage Page, AthenaWorkbook CurrentWB)
        {
            if (_NextValueLeftInitialised == false)
            {
                InitNextValueLeft(Cell, Page, CurrentWB);
            }
            return this._NextValueLeft;
        }

        public int NextValueRight(AthenaCell Cell, AthenaPage Page, AthenaWorkbook CurrentWB)
        {
            if (_NextValueRightInitialised == false)
            {
                InitNextValueRight(Cell, Page, CurrentWB);
            }
            return this._NextValueRight;
        }

        public int AutoSpanLeft { get { return this._AutoSpanLeft; } }
        public int AutoSpanRight { get { return this._AutoSpanRight; } }

        public AthenaAlignments AlignmentType { get { return this._AlignmentType; } }

        public string DivWidth { get { if (_DivWidth != 0) { return _DivWidth + "px"; } else { return "100%"; } } }
        public string DivHeight { get { if (_DivHeight != 0) { return _DivHeight + "px"; } else { return ""; } } }
        public string DivMarginLeft { get { return _DivMarginLeft + "px"; } }
        public string DivMarginRight { get { return _DivMarginRight + "px"; } }
        public string DivClipRight { get { if (_DivClipRight != 0) { return _DivClipRight + "px"; } else { return "100%"; } } }
        public string DivClipLeft { get { return _DivClipLeft + "px"; } }
        public string AutospanClassName { get { return this._AutospanClassName; } }

        #region O/S Overrides

        public override string ToString()
        {
            return GetOverflowStyle(false);
        }

        #endregion O/S Overrides

        #region Methods

        /// <summary>
        /// Always writes width and a clip rect whose top and bottom are 0px and 100%. Only a cell
        /// that spills gets absolute positioning and a z-index so it overlays its neighbours; debug
        /// mode also tints it. Margins appear only when non-zero, and height, with !important, only
        /// when positive.
        /// </summary>
        public string GetOverflowStyle(bool IsDebug)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("width:");
            sb.Append(this.DivWidth);
            sb.Append(";clip:rect(0px,");
            sb.Append(this.DivClipRight);
            sb.Append(",100%,");
            sb.Append(this.DivClipLeft);
            sb.Append(");");
            if ((this._AutoSpanLeft > 0) || (this._AutoSpanRight > 0))
            {
                if (IsDebug == true)
                {
                    sb.Append("background-color:Orange;filter:alpha(opacity=60);");
                }
                sb.Append("z-Index:1210;position:absolute;");
            }
            if (this._DivMarginLeft != 0)
            {
                sb.Append("margin-left:");
                sb.Append(this.DivMarginLeft);
                sb.Append(";");
            }
            if (this._DivMarginRight != 0)
            {
                sb.Append("margin-right:");
                sb.Append(this.DivMarginRight);
                sb.Append(";");
            }
            if (this._DivHeight > 0)
            {
                sb.Append("height:");
                sb.Append(this.DivHeight);
                sb.Append(" !important;");
            }
            return sb.ToString();
        }

        /// <summary>
        /// Scans right up to the page's last column, or the sheet's last column without a page. The
        /// first defined non-blank cell is the stop. Example: cell in column 2, limit 5. A value in
        /// column 4 gives 4; all blanks give 6. If the cell already sits at the limit, the loop
        /// does not run and the field keeps its current value.
        /// </summary>
        private void InitNextValueRight(AthenaCell Cell, AthenaPage Page, AthenaWorkbook CurrentWB)
        {
            if (_NextValueRightInitialised == false)
            {
                for (int c = Cell.Column + 1; c <= ((Page != null) ? Page.PageRangeCol2 : Cell.Sheet.ColumnCount - 1); c++)
                {
                    if (Cell.Sheet.IsCellDefined(Cell.Row, c) == true && Cell.Sheet.GetCellAt(Cell.Row, c).IsBlankFormula == false)
                    {
                        this._NextValueRight = c;
                        break;
                    }
                    else if (c == ((Page != null) ? Page.PageRangeCol2 : Cell.Sheet.ColumnCount - 1))
                    {
                        this._NextValueRight = c + 1;
                        break;
                    }
                }
                _NextValueRightInitialised = true;
            }
        }

        /// <summary>
        /// Mirrors InitNextValueRight leftwards down to the page's first column or 0. If no value
        /// is found the stop is one before the limit, e.g. -1 for a limit of 0.
        /// </summary>
        private void InitNextValueLeft(AthenaCell Cell, AthenaPage Page, AthenaWorkbook CurrentWB)
        {
            if (_NextValueLeftInitialised == false)
            {
                System.Drawing.Color BackgroundColor = CurrentWB.FormatManager.Styles[Cell.Style].BackgroundColor;
                for (int c = Cell.Column - 1; c >= ((Page != null) ? Page.PageRangeCol1 : 0); c--)
                {
                    if (Cell.Sheet.IsCellDefined(Cell.Row, c) == true && Cell.Sheet.GetCellAt(Cell.Row, c).IsBlankFormula == false)
                    {
                        this._NextValueLeft = c;
                        break;
                    }
                    else if (c == ((Page != null) ? Page.PageRangeCol1 : 0))
                    {
                        this._NextValueLeft = c - 1;
                        break;
                    }
                }
                this._NextValueLeftInitialised = true;
            }
        }

        #endregion Methods

    }
}
