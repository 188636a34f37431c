/*
 * Divides a worksheet, or one named view area of it, into a grid of pages whose pixel size comes
 * from the page type and orientation, and tracks the cell range on one current page. Each
 * constructor first sets the row and column counts, then runs calcPageLimits once. That walk sums
 * pixel sizes over every row and column to record where pages break, their pixel offsets, the
 * current page's inclusive range, the last page row and column, and the total sheet size. The page
 * number is derived afterwards because it depends on the page-column count. Later, the
 * CurrentPageRow and CurrentPageCol setters move the range using the stored breaks, and the
 * CalcLast...Reach and CalcSinglePageModeFinalBreaks methods append trailing breaks.
 */
#region using directives

using System;
using System.Collections;
using Agora.Athena.Datasources;

#endregion

namespace Agora.Athena.Render
{
	/// <summary>
	/// Summary description for AthenaPage.
	/// </summary>
	public class AthenaPage
	{
		#region Local Variables

		private int _SheetID;
		private int _CurrentPageNumber = 1;
		private AthenaPageTypes _PageType;
        private AthenaPageOrientation _PageOrientation;
        private int _PageWidth;
		private int _PageHeight;
		private string _AreaName = null;
		/// <summary>
		/// Row index where each page row starts, indexed by page row. The private constructor seeds
		/// entry 0, and calcPageLimits appends one entry each time the running height crosses
		/// another page height.
		/// </summary>
		private ArrayList _PageRowBreaks = new ArrayList();
		/// <summary>
		/// Top pixel offset of each entry in _PageRowBreaks at the same index, measured from the
		/// first row walked, so a view area's first row is pixel 0.
		/// </summary>
		private ArrayList _PageRowBreakPixel = new ArrayList();
		/// <summary>
		/// Column counterparts of the two row lists above, filled the same way from column widths.
		/// </summary>
		private ArrayList _PageColBreaks = new ArrayList();
		private ArrayList _PageColBreakPixel = new ArrayList();
		private AthenaRange _PreHighlight;
		private int _CurrentPageRow;
		private int _CurrentPageCol;
		/// <summary>
		/// _Row1.._Row2 and _Col1.._Col2 are the inclusive range of the current page. During
		/// calcPageLimits, 0 means not yet found, -1 means a target cell is still being searched
		/// for, and -2 means the target fell on the first page.
		/// </summary>
		private int _Row1;
		private int _Row2;
		private int _Col1;
		private int _Col2;
		/// <summary>
		/// Zero-based index of the last page row and column. 0 also means not yet computed, so
		/// calcPageLimits fills them only while they are still 0.
		/// </summary>
		private int _MaxPageRow;
		private int _MaxPageCol;
		private int _SheetWidth;
		private int _SheetRows;
		private int _SheetColumns;
		private int _SheetHeight;
		/// <summary>
		/// Cached results of the CalcLast...Reach methods, where 0 means not computed yet.
		/// </summary>
		private int _LastPageRowReach;
		private int _LastPageColReach;

		#endregion Local Variables

        #region Constructors

        /// <summary>
        /// Every constructor chains here so that page 0 starts at row 0, column 0 and pixel 0
        /// before calcPageLimits appends later breaks. For a view area, calcPageLimits overwrites
        /// the two index entries with the area's start.
        /// </summary>
        private AthenaPage()
        {
            _PageRowBreaks.Add(0);
            _PageRowBreakPixel.Add(0);
            _PageColBreaks.Add(0);
            _PageColBreakPixel.Add(0);
		}

		/// <summary>
		/// Constructor 1
		/// </summary>
		public AthenaPage(
			AthenaWorksheet Sheet,
			string ViewAreaName
		) : this() {

            _SheetID = Sheet.SheetID;
            _PageType = Sheet.Options.PageSize;
            _PageOrientation = Sheet.Options.PageOrientation;
            _AreaName = ViewAreaName;

			if (_AreaName != null) {
				AthenaWorksheetViewArea TempArea = Sheet.GetViewArea(_AreaName);
				// View area bounds are inclusive, so rows 5 to 9 give a count of 5. The
				// whole-sheet branch below stores one less than RowCount instead.
				_SheetRows = (TempArea.EndCell.Row - TempArea.StartCell.Row) + 1;
				_SheetColumns = (TempArea.EndCell.Column - TempArea.StartCell.Column) + 1;
			} else {
				_SheetRows = (Sheet.RowCount-1);
                _SheetColumns = (Sheet.ColumnCount-1);
            }

            _CurrentPageRow = 0;
			_CurrentPageCol = 0;
            calcPageLimits(Sheet);
			// calcPageNumber has to run after calcPageLimits because it multiplies by _MaxPageCol,
			// which is only set there.
			_CurrentPageNumber = calcPageNumber();
		}

		/// <summary>
		/// Constructor 2
		/// </summary>
		public AthenaPage(
			AthenaWorksheet Sheet,
			int PageRow,
			int PageCol,
			string ViewAreaName
		) : this() {

            _SheetID = Sheet.SheetID;
            _PageType = Sheet.Options.PageSize;
            _PageOrientation = Sheet.Options.PageOrientation;
            _AreaName = ViewAreaName;

			if (_AreaName != null) {
                AthenaWorksheetViewArea TempArea = Sheet.GetViewArea(_AreaName);
				_SheetRows = (TempArea.EndCell.Row - TempArea.StartCell.Row) + 1;
				_SheetColumns = (TempArea.EndCell.Column - TempArea.StartCell.Column) + 1;
			} else {
                _SheetRows = (Sheet.RowCount-1);
                _SheetColumns = (Sheet.ColumnCount-1);
            }

            // The requested page row and column are set before calcPageLimits so that its loops
            // pick out that page's range. A nonzero value leaves _Row1 or _Col1 at 0 rather than
            // -1, which switches off the target search.
            _CurrentPageRow = PageRow;
			_CurrentPageCol = PageCol;
            calcPageLimits(Sheet);
			_CurrentPageNumber = calcPageNumber();
		}

		/// <summary>
		/// Constructor 3
		/// </summary>
		public AthenaPage(
			AthenaWorksheet Sheet,
			AthenaRange RangeCoord
		) : this() {

            _SheetID = Sheet.SheetID;
            _PageType = Sheet.Options.PageSize;
            _PageOrientation = Sheet.Options.PageOrientation;
            _SheetRows = Sheet.RowCount - 1;
            _SheetColumns = Sheet.ColumnCount - 1;
            // The range is kept for PreHighlight. Its top-left cell is passed as the target, so
            // the page chosen is the one containing Col1, Row1, and calcPageLimits works out the
            // page row and column from it.
            _PreHighlight = RangeCoord;

            calcPageLimits(Sheet, RangeCoord.Col1, RangeCoord.Row1);
			_CurrentPageNumber = calcPageNumber();
		}

		/// <summary>
		/// Constructor 4
		/// </summary>
		public AthenaPage(
			AthenaWorksheet Sheet,
			int VisibleAreaX,
			int VisibleAreaY,
			int VisibleAreaWidth,
			int VisibleAreaHeight
		) : this() {

            _SheetID = Sheet.SheetID;
            _PageType = Sheet.Options.PageSize;
            _PageOrientation = Sheet.Options.PageOrientation;
            _SheetRows = (Sheet.RowCount-1);
            _SheetColumns = (Sheet.ColumnCount-1);

            // Here the target is a pixel offset rather than a cell. With a positive visible width
            // or height, calcPageLimits stops at the first row or column whose running total
            // passes that offset.
            calcPageLimits(Sheet, VisibleAreaX, VisibleAreaY, VisibleAreaWidth, VisibleAreaHeight);
			_CurrentPageNumber = calcPageNumber();
		}

        #endregion Constructors

        #region Static Methods

        public static int GetPageWidthPixelsByType(AthenaPageTypes Type,AthenaPageOrientation Orientation) {
            return GetPagePixelsByType(Type,true,Orientation);
        }

		public static int GetPageHeightPixelsByType(AthenaPageTypes Type,AthenaPageOrientation Orientation) {
            return GetPagePixelsByType(Type,false,Orientation);
        }

		private static int GetPagePixelsByType(AthenaPageTypes Type,bool IsWidth, AthenaPageOrientation Orientation) {
            
            // Landscape swaps the two sizes, so asking for a Letter landscape width yields the
            // portrait height, 900.
            if (Orientation==AthenaPageOrientation.Landscape) {
                IsWidth = !IsWidth;
            }

            switch (Type) {
				case AthenaPageTypes.A3 : {
					if (IsWidth) {
						return 970;
					} else {
						return 1380;
					}
				}
				case AthenaPageTypes.A5 : {
					if (IsWidth) {
						return 320;
					} else {
						return 487;
					}
				}
				case AthenaPageTypes.Letter : {
					if (IsWidth) {
						return 640;
					} else {
						return 900;
					}
				}
				// Every page type not listed above uses 640 by 975.
				default : {
					if (IsWidth) {
						return 640;
					} else {
						return 975;
					}
				}
			}
		}

		#endregion Static Methods

		#region Properties
		
		public AthenaPageTypes PageType 
		{
			get { return _PageType; }
        }
        
        public AthenaPageOrientation PageOrientation 
        {
            get { return _PageOrientation; }
        }

		public int SheetID 
		{
			get { return _SheetID; }
		}

		public int MaxPageRow 
		{
			get { return _MaxPageRow; }
		}

		public int MaxPageCol 
		{
			get { return _MaxPageCol; }
		}

		public int CurrentPageNumber
		{
			get { return _CurrentPageNumber; }
		}

		public int PageRangeRow1
		{
			get { return _Row1; }
		}

		public int PageRangeRow2
		{
			get { return _Row2; }
		}

		public int PageRangeCol1
		{
			get { return _Col1; }
		}

		public int PageRangeCol2
		{
			get { return _Col2; }
		}

		public string PreHighlight
		{
			get {
				// A range that starts at row 0, column 0 counts as no highlight and yields an
				// empty string.
				if (_PreHighlight.Row1 == 0 && _PreHighlight.Col1 == 0) {
					return "";
				} else {
					return _PreHighlight.ToString();
				}
			}
		}

        public int SheetWidth
        {
            get { return _SheetWidth; }
        }

        public int SheetHeight
        {
            get { return _SheetHeight; }
        }

        public int SheetRows
        {
            get { return _SheetRows; }
        }

        public int SheetColumns
        {
            get { return _SheetColumns; }
        }

        public int PageWidthPixels 
		{
			get {
				// 0 marks the size as not yet looked up. The value is fetched once from the page
				// type and orientation and then cached.
				if (_PageWidth == 0) {
					_PageWidth = GetPageWidthPixelsByType(_PageType,_PageOrientation);
				}
				return _PageWidth;
			}
		}

		public int PageHeightPixels 
		{
			get {
				if (_PageHeight == 0) {
					_PageHeight = GetPageHeightPixelsByType(_PageType,_PageOrientation);
				}
				return _PageHeight;
			}
		}

		public bool IsViewArea 
		{
			get 
			{
				if (_AreaName==null)
					return false;
				return true;
			}
		}

		public string ViewAreaName 
		{
			get { 
				return _AreaName;
			}
        }

		#endregion Properties

		#region Methods

		/// <summary>
		/// CalcPageLimitsOverload1
		/// </summary>
		private void calcPageLimits(
			AthenaWorksheet Sheet
		)
		{
			// A view area is walked from its start cell to one past its end cell, and the whole
			// sheet from 0 to RowCount and ColumnCount. Passing -1 for the target and the visible
			// size means no target page is searched for.
			if (_AreaName!=null) {
				AthenaWorksheetViewArea va = Sheet.GetViewArea(_AreaName);
							
				calcPageLimits(
					Sheet, 
					va.StartCell.Row, 
					va.StartCell.Column, 
					va.EndCell.Row+1, 
					va.EndCell.Column+1,
					-1,
					-1, 
					-1,
					-1);
			} else {
				calcPageLimits(
					Sheet, 
					0, 
					0, 
					Sheet.RowCount, 
					Sheet.ColumnCount,
					-1, 
					-1,
					-1,
					-1);
			}
		}

		/// <summary>
		/// CalcPageLimitsOverload2
		/// </summary>
		private void calcPageLimits(
			AthenaWorksheet Sheet, 
			int CellX, 
			int CellY
		) {
			// The cell goes in as CellX (column) and CellY (row) with no visible size, so
			// calcPageLimits matches row and column indices exactly rather than pixel offsets.
			calcPageLimits(
				Sheet, 
				0,
				0,
				(Sheet.RowCount), 
				(Sheet.ColumnCount),
				CellX, 
				CellY, 
				-1, 
				-1);
		}


		/// <summary>
		/// CalcPageLimitsOverload3
		/// </summary>
		private void calcPageLimits(
			AthenaWorksheet Sheet, 
			int VisibleAreaX, 
			int VisibleAreaY, 
			int VisibleAreaWidth, 
			int VisibleAreaHeight
		) {
            calcPageLimits(
				Sheet, 
				0, 
				0, 
				(Sheet.RowCount), 
				(Sheet.ColumnCount),
				VisibleAreaX, 
				VisibleAreaY, 
				VisibleAreaWidth, 
				VisibleAreaHeight);
		}


		/// <summary>
		/// CalcPageLimitsBase
		/// </summary>
		private void calcPageLimits(
			AthenaWorksheet Sheet, 
			int StartRow,
			int StartCol,
			int EndRow,
			int EndCol,
			int CellX, 
			int CellY, 
			int VisibleWidth, 
			int VisibleHeight
		) {
            // location of row loop
            int curr_height = 0;
            // location of column loop
            int curr_width = 0;
            // used for finding start and end of rows
            double div;
            // used for visible areas to ignore number of hidden rows
            int adj_row = 0;

            // For a view area, page 0 begins at the area's first row and column instead of 0. The
            // pixel lists keep 0, so all offsets are relative to the area.
            if (this.IsViewArea == true) 
			{
				_PageRowBreaks[0] = StartRow;
				_PageColBreaks[0] = StartCol;
			}

            // calculate the page limits rows
            if (this._CurrentPageRow == 0) { this._Row1 = -1; }
            // Each row adds to curr_height: an undefined row adds the default height, a visible
            // row adds its own height, and a run of hidden rows adds one pixel in total, with
            // adj_row counting the run. _Row1 is -1 when the current page row is 0, which allows
            // the target search below.
            for (int row=StartRow; row<EndRow; row++) {

				// if not defined is default 17
				if (Sheet.IsRowDefined(row)==false) {
					curr_height += AthenaRowColumnCollection.DefaultRowHeight;
                    adj_row = 0;
                } else {
                    if (Sheet.GetRowAt(row).IsVisible==true) {
						curr_height += Sheet.GetRowHeightAt(row);
                        adj_row = 0;
                    } else {
                        if (adj_row == 0) { curr_height += 1; }
                        adj_row++;
                    }
                }
				
                // estimate the position for the page before it was displayed
                if (_Row1 == -1 && CellY > -1) {
                    // The target is reached when the row index equals CellY (cell mode) or the
                    // running height passes CellY pixels (visible-area mode). If it lies beyond
                    // the first page, rows are removed until curr_height no longer exceeds the top
                    // of the target's page. With page height 975 and curr_height 2100, div is
                    // about 2.15 and Math.Round(2.65) - 1 is 2, so rows are removed until
                    // curr_height is at most 1950.
                    if ((VisibleHeight <= 0 && row == CellY) || (VisibleHeight > 0 && curr_height > CellY)) {
                        div = (double)curr_height / (double)PageHeightPixels;
                        if (div > 1)
                        {
                            // subtract current height by rows until match
                            while (((double)curr_height / (double)PageHeightPixels) > (int)Math.Round(div + 0.5) - 1) 
                            {
                                row--;
                                if (Sheet.IsRowDefined(row)==false) {
                                    curr_height -= AthenaRowColumnCollection.DefaultRowHeight;
                                    adj_row = 0;
                                } else {
                                    if (Sheet.GetRowAt(row).IsVisible==true) {
                                        curr_height -= Sheet.GetRowHeightAt(row);
                                        adj_row = 0;
                                    } else {
                                        if (adj_row == 0) { curr_height -= 1; }
                                        adj_row++;
                                    }
                                }
                            }
                            // _Row1 becomes the row after the one the walk-back stopped on.
                            // Starting from that stopped row, the code steps forward over hidden
                            // rows, adds one pixel if it stepped past _Row1, and adds the height
                            // of the row it lands on. It then derives the page row from the total,
                            // e.g. 1957 / 975 ≈ 2.007 and Math.Round(2.507) - 1 = 2. The loop
                            // variable itself is moved, so the outer loop resumes from there.
                            _Row1 = (row + 1);
                            while (Sheet.GetRowAt(row).IsVisible==false) { row++; }
                            if (row > _Row1) { curr_height++; }
                            curr_height += Sheet.GetRowHeightAt(row);
                            _CurrentPageRow = (int)Math.Round(((double)curr_height / (double)PageHeightPixels) + 0.5) - 1;                            
                        }
                        else
                        {
                            // The target lies on the first page. -2 ends the search, and the range
                            // later falls back to StartRow.
                            this._Row1 = -2;
                        }
                    }
                }

                // determine row break points
                if (curr_height > (PageHeightPixels * _PageRowBreaks.Count))
                {
                    if (CellY == -1 || _Row1 != -1)
                    {
                        _PageRowBreaks.Insert(_PageRowBreaks.Count, row);
                        _PageRowBreakPixel.Insert(_PageRowBreakPixel.Count, curr_height - Sheet.GetRowHeightAt(row));
                    }
                }

                // only do if page is not zero and it is while less than curr_height
                if (_Row1 == 0 && curr_height > (PageHeightPixels * _CurrentPageRow))
                {
                    _Row1 = row;
                }
                if (_Row2 == 0 && curr_height > (PageHeightPixels * (_CurrentPageRow + 1)))
                {
                    if (CellY == -1 || _Row1 != -1)
                    {
                        _Row2 = (row - 1);
                    }
                }

                // break out if we have read all our data
                if (_MaxPageRow > 0 && _Row1 != 0 && _Row2 != 0)
                {
                    break;
                }
            }
            // fill in rows for last page
            if (_MaxPageRow == 0)
            {
                // the maximum row break
                div = (double)curr_height / (double)PageHeightPixels;
                // The last page row comes from the total height. For example, 2100 pixels over 975
                // gives div ≈ 2.15 and Math.Round(2.65) - 1 = 2, so page rows run 0 to 2. A total
                // of one page or less gives 0.
                if (div <= 1)
                {
                    _MaxPageRow = 0;
                }
                else
                {
                    _MaxPageRow = (int)Math.Round(div + 0.5) - 1;
                }
                // sheet height
                _SheetHeight = curr_height;
            }
            // if we have done visiting the entire table then set at end
            if (_Row2 == 0 && curr_height <= (PageHeightPixels * (_CurrentPageRow + 1)))
            {
                // If no row overflowed the current page and the total fits within it, the page
                // runs to the last row walked, EndRow - 1.
                _Row2 = (EndRow - 1);
            }

            // if it is not assigned, set it to the start of the table (otherwise will be assigned)
            if (_Row1 <= -1) { _Row1 = StartRow; }

            // calculate the page limits columns
            curr_width = 0;
            double curr_div;
            int adj_col = 0;
            // Columns repeat the row logic with widths, the column target CellX and the visible
            // width, including the same -1 and -2 markers for _Col1.
            if (_CurrentPageCol == 0) { this._Col1 = -1; }
            for (int col = StartCol; col < EndCol; col++) {

				if (Sheet.IsColumnDefined(col) == false) {
					curr_width += AthenaRowColumnCollection.DefaultColumnWidth;
                    adj_col = 0;
                } else {
					if (Sheet.GetColumnAt(col).IsVisible==true) {
						curr_width += Sheet.GetColumnWidthAt(col);
                        adj_col = 0;
                    } else {
                        if (adj_col == 0) { curr_width += 1; }
                        adj_col++;
                    }
                }

                // estimate the position for the page before it was displayed
                if (_Col1 == -1 && CellX > -1)
                {
                    if ((VisibleWidth <= 0 && col == CellX) || (VisibleWidth > 0 && curr_width > CellX))
                    {
                        curr_div = (double)curr_width / (double)PageWidthPixels;
                        if (curr_div > 1)
                        {
                            // subtract current width by cols until match
                            while (((double)curr_width / (double)PageWidthPixels) > (int)Math.Round(curr_div + 0.5) - 1)
                            {
                                col--;
                                if (Sheet.IsColumnDefined(col) == false) {
                                    curr_width -= AthenaRowColumnCollection.DefaultColumnWidth;
                                    adj_col = 0;
                                } else {
                                    if (Sheet.GetColumnAt(col).IsVisible==true) {
                                        curr_width -= Sheet.GetColumnWidthAt(col);
                                        adj_col = 0;
                                    } else {
                                        if (adj_col == 0) { curr_width -= 1; }
                                        adj_col++;
                                    }
                                }
                            }
                            _Col1 = (col + 1);
                            while (Sheet.GetColumnAt(col).IsVisible==false) { col++; }
                            if (col > _Col1) { curr_width++; }
							curr_width += Sheet.GetColumnWidthAt(col);
                            _CurrentPageCol = (int)Math.Round(((double)curr_width / (double)PageWidthPixels) + 0.5) - 1;
                        }
                        else
                        {
                            this._Col1 = -2;
                        }
                    }
                }

                // determine col break points
                if (curr_width > (PageWidthPixels * _PageColBreaks.Count))
                {
                    if (CellX == -1 || _Col1 != -1)
                    {
                        _PageColBreaks.Insert(_PageColBreaks.Count, col);
                        _PageColBreakPixel.Insert(_PageColBreakPixel.Count, curr_width - Sheet.GetColumnWidthAt(col));
                    }
                }

                // only do if page is not zero and it is while less than curr_width
                if (_Col1 == 0 && curr_width > (PageWidthPixels * _CurrentPageCol))
                {
                    _Col1 = col;
                }
                if (_Col2 == 0 && curr_width > (PageWidthPixels * (_CurrentPageCol + 1)))
                {
                    if (CellX == -1 || _Col1 != -1)
                    {
                        _Col2 = (col - 1);
                    }
                }

                // break out if we have read all our data
                if (_MaxPageCol > 0 && _Col1 != 0 && _Col2 != 0)
                {
                    break;
                }
            }
            // fill in cols for last page
            if (_MaxPageCol == 0)
            {
                // the maximum col break
                curr_div = (double)curr_width / (double)PageWidthPixels;
                if (curr_div <= 1)
                {
                    _MaxPageCol = 0;
                }
                else
                {
                    // As for rows, a total width of 1500 over 640 gives about 2.34 and
                    // Math.Round(2.84) - 1 = 2, so page columns run 0 to 2.
                    _MaxPageCol = (int)Math.Round(curr_div + 0.5) - 1;
                }
                // sheet width
                _SheetWidth = curr_width;
            }
            // if we have done visiting the entire table then set at end
            if (_Col2 == 0 && curr_width <= (PageWidthPixels * (_CurrentPageCol + 1)))
            {
                _Col2 = (EndCol - 1);
            }

            // if it is not assigned, set it to the start of the table (otherwise will be assigned)
            if (_Col1 <= -1) { _Col1 = StartCol; }
        }

		private int calcPageNumber()
		{
			// Stores the number as well as returning it, so CurrentPageNumber follows the latest
			// page row and column.
			_CurrentPageNumber = calcPageNumber(
				_CurrentPageRow,
				_CurrentPageCol
			);
			return _CurrentPageNumber;
		}

		public int calcPageNumber(
			int r,
			int c
		)
		{
			// Pages are numbered from 1, left to right along each page row. With _MaxPageCol 2
			// (three page columns), r = 1 and c = 2 give 2 + 1 + 3 = 6.
			return c + 1 + ( r * (_MaxPageCol+1) );
		}

		public override string ToString()
		{
			// Yields e.g. "r1c2" from the zero-based page row and column.
			return "r" + _CurrentPageRow + "c" + _CurrentPageCol; 
		}

		#endregion Methods

		#region Methods related to paginated rendering

		public int CurrentPageRow 
		{
			get {
				return _CurrentPageRow;
			}
			set {

				_CurrentPageRow = value;
				calcPageNumber();
				// The range is read from the stored breaks rather than recomputed. It runs from
				// the page's break to one before the next break, or to _SheetRows - 1 on the last
				// recorded page. The value must be below PageRowBreakCount, since the ArrayList
				// indexer throws otherwise.
				_Row1 = (int)_PageRowBreaks[_CurrentPageRow];
				if (_CurrentPageRow+1 < _PageRowBreaks.Count) {
					_Row2 = ((int)_PageRowBreaks[(_CurrentPageRow+1)])-1;
				} else {
					_Row2 = _SheetRows-1;
				}
			}
		}

		public int CurrentPageCol 
		{
			get {
				return _CurrentPageCol;
			}
			set {
				
				_CurrentPageCol = value;
				calcPageNumber();
				// Same as the row setter, using the column breaks and _SheetColumns.
				_Col1 = (int)_PageColBreaks[_CurrentPageCol];
				if (_CurrentPageCol+1 < _PageColBreaks.Count) {
					_Col2 = ((int)_PageColBreaks[(_CurrentPageCol+1)])-1;
				} else {
					_Col2 = _SheetColumns-1;
				}

			}
		}

		public bool IsCellOnPage(int RowIndex,int ColIndex)
		{
			if (this.IsRowOnPage(RowIndex)==true &&
				this.IsColumnOnPage(ColIndex)==true) {
				return true;
			}
			return false;
		}

		public bool IsRowOnPage(int RowIndex)
		{
			// Both bounds are inclusive.
			if (RowIndex>=_Row1 && RowIndex<=_Row2) {
				return true;
			}
			return false;
		}

		public bool IsColumnOnPage(int ColIndex)
		{
			if (ColIndex>=_Col1 && ColIndex<=_Col2) {
				return true;
			}
			return false;
		}

		public bool IsRowAtPageBreak(int RowIndex)
		{
			// Index 0 is the first page's start and is skipped, so only rows that begin the second
			// or a later page row match. The list must hold at least _MaxPageRow + 1 entries.
			for (int r=1; r<=_MaxPageRow; r++) {
				if (((int)_PageRowBreaks[r]) == RowIndex) {
					return true;
				}
			}
			return false;
		}

		public bool IsColumnAtPageBreak(int ColIndex)
		{
			for (int c=1; c<=_MaxPageCol; c++) {
				if (((int)_PageColBreaks[c]) == ColIndex) {
					return true;
				}
			}
			return false;
		}

		public int PageRowBreakCount 
		{
			get {
				return _PageRowBreaks.Count;
			}
		}

		public int PageRowBreak(int PageRow)
		{
			return (int)_PageRowBreaks[PageRow];
		}

        public int PageColumnBreakCount
        {
            get {
                return _PageColBreaks.Count;
            }
        }

        public int PageColumnBreak(int PageCol)
        {
            return (int)_PageColBreaks[PageCol];
        }

        /// <summary>
        /// Retrieve the pixel position for the current page for the start of the row
        /// </summary>
        /// <returns>a pixel value</returns>
        public int PageRowBreakPixel() {
            return PageRowBreakPixel(_CurrentPageRow);
        }

		/// <summary>
		/// Retrieve the pixel position for a supplied page number for the start of the row
		/// </summary>
		/// <param name="PageRow">the RowIndex of _PageRowBreaks</param>
		/// <returns>a pixel value</returns>
		public int PageRowBreakPixel(int PageRow) {
            // Pages past the recorded pixel list yield 0 instead of throwing.
            if (PageRow < _PageRowBreakPixel.Count) {
                return (int)_PageRowBreakPixel[PageRow];
            }
            return 0;
		}

        /// <summary>
        /// Retrieve the pixel position for the current page for the start of the column
        /// </summary>
        /// <returns>a pixel value</returns>
        public int PageColumnBreakPixel() {
            return PageColumnBreakPixel(_CurrentPageCol);
        }

		/// <summary>
		/// Retrieve the pixel position for a supplied page number for the start of the column
		/// </summary>
		/// <param name="PageCol">the index of _PageColBreaks</param>
		/// <returns>a pixel value</returns>
		public int PageColumnBreakPixel(int PageCol) {
            if (PageCol < _PageColBreakPixel.Count) {
                return (int)_PageColBreakPixel[PageCol];
            }
            return 0;
		}

		#endregion Methods related to paginated rendering

		#region Sheet-based transforms

		public int CalcLastPageRowReach(
			bool SetAsRow2
		) {
			if (_LastPageRowReach == 0) {

				// Estimates how many more 17-pixel rows would fill the unused space of the last
				// page row. With page height 975, _MaxPageRow 2 and _SheetHeight 2100, 825 / 17 ≈
				// 48.53 and Math.Round(48.03) = 48, so the reach is _SheetRows + 48. The result is
				// cached, with 0 meaning not computed.
				_LastPageRowReach = this._SheetRows+(int)Math.Round((((_MaxPageRow+1)*(this.PageHeightPixels)) - _SheetHeight) / 17.0 - 0.5);

				if (SetAsRow2==true) {
					if (!this.IsViewArea) {

						// Outside a view area, a break is appended just past the reach, and its
						// pixel is extended by the default row height for each added row. In a
						// view area, the break goes one past the area's last row at the sheet
						// height, and _Row2 moves to that last row.
						_PageRowBreaks.Add(_LastPageRowReach+1);
						_PageRowBreakPixel.Add(SheetHeight+((_LastPageRowReach-_SheetRows)*AthenaRowColumnCollection.DefaultRowHeight));

					} else {

						_PageRowBreaks.Add((int)_PageRowBreaks[0]+_SheetRows);
						_PageRowBreakPixel.Add(SheetHeight);
						_Row2 = ((int)_PageRowBreaks[(_PageRowBreaks.Count-1)])-1;

					}
				}
			}
			// Runs on every call with SetAsRow2, even when the reach is cached. It sets _Row2 to
			// the reach and _SheetRows to reach + 1, so repeating the call leaves the same values.
			if (SetAsRow2==true && !this.IsViewArea) {
				_Row2 = _LastPageRowReach;
				_SheetRows += (_LastPageRowReach-_SheetRows)+1;
			}
			return _LastPageRowReach;
		}

		public int CalcLastPageColumnReach(
			bool SetAsCol2
		) {
			if (_LastPageColReach == 0) {

				// Same as the row version, but uses 64 pixels per added column and the default
				// column width.
				_LastPageColReach = this._SheetColumns+(int)Math.Round((((_MaxPageCol+1)*(this.PageWidthPixels)) - _SheetWidth) / 64.0 - 0.5);

				if (SetAsCol2==true) {
					if (!this.IsViewArea) {

						_PageColBreaks.Add(_LastPageColReach+1);
						_PageColBreakPixel.Add(SheetWidth+((_LastPageColReach-_SheetColumns)*AthenaRowColumnCollection.DefaultColumnWidth));

					} else {

						_PageColBreaks.Add((int)_PageColBreaks[0]+_SheetColumns);
						_PageColBreakPixel.Add(SheetWidth);
						_Col2 = ((int)_PageColBreaks[(_PageColBreaks.Count-1)])-1;

					}
				}
			}
			if (SetAsCol2==true && !this.IsViewArea) {
				_Col2 = _LastPageColReach;
				_SheetColumns += (_LastPageColReach-_SheetColumns)+1;
			}
			return _LastPageColReach;
		}

		public void CalcSinglePageModeFinalBreaks()
		{
			// rows
			if ((int)_PageRowBreaks[_PageRowBreaks.Count-1] != _SheetRows+1+(IsViewArea?(PageRowBreak(0)-1):0)) {
				// Appends a terminal break one past the last row unless it is already the last
				// entry, so repeated calls add nothing. For the whole sheet the value is
				// _SheetRows + 1; for a view area the area's start is added, so rows 5 to 9 give 5
				// + 1 + 4 = 10. Its pixel is the total sheet height.
				_PageRowBreaks.Add(_SheetRows+1+(IsViewArea?(PageRowBreak(0)-1):0));
				_PageRowBreakPixel.Add(_SheetHeight);
			}
			// columns
			if ((int)_PageColBreaks[_PageColBreaks.Count-1] != _SheetColumns+1+(IsViewArea?(PageColumnBreak(0)-1):0)) {
				_PageColBreaks.Add(_SheetColumns+1+(IsViewArea?(PageColumnBreak(0)-1):0));
				_PageColBreakPixel.Add(_SheetWidth);
			}
		}

		public bool IsPageColWithinVisibleArea(int c, int VisibleAreaX, int VisibleAreaWidth)
		{
			// A page column past the last one, or a viewport starting beyond the sheet width, is
			// reported as not visible.
			if (c>_MaxPageCol) {
				return false;
			}

			// if outside the visible area 
			if (VisibleAreaX > _SheetWidth) {
				return false;
			}

			// find first column
			int pg_s = 0;
			// Finds pg_s, the page before the first page whose start pixel is past VisibleAreaX,
			// or the first page whose start equals VisibleAreaWidth. It stays 0 if neither occurs.
			for (int pg=0; pg<_PageColBreakPixel.Count; pg++) {
				if ((int)_PageColBreakPixel[pg] > VisibleAreaX) {
					pg_s = pg-1;
					break;
				} else if ((int)_PageColBreakPixel[pg] == VisibleAreaWidth) {
					pg_s = pg;
					break;
				}
			}

			// curr is pg_s's start relative to the viewport's left edge. Each page's start is then
			// placed relative to the viewport. The first page starting past the right edge ends
			// the scan, and c counts only if it lies before that page; a start inside the width
			// returns true once the index reaches c. Example: starts 0, 640 and 1280 with X 700
			// and width 800 give pg_s = 1 and curr = -60. Page 2 then starts at 580, inside 800,
			// so c = 2 is true.
			int curr = (int)_PageColBreakPixel[pg_s]-VisibleAreaX;
			for (int pg=pg_s; pg<_PageColBreakPixel.Count; pg++) {
				if (curr+((int)_PageColBreakPixel[pg]-(int)_PageColBreakPixel[pg_s]) > VisibleAreaWidth) {
					if (pg <= c) {
						return false;
					} else {
						return true;
					}
				} else {
					if (pg >= c) {
						return true;
					}
				}
			}

			return false;
		}

		#endregion
	
        #region Object Overrides

		public override bool Equals(object obj)
		{
			// Pages are equal when their current ranges, page number, page counts, type,
			// orientation and sheet size all match. The sheet ID and view area name are not
			// compared.
			if (obj.GetType()!=typeof(AthenaPage)) {
				return false;
			}
			if (((AthenaPage)obj).PageRangeCol1!=this._Col1) {
				return false;
			}
			if (((AthenaPage)obj).PageRangeRow1!=this._Row1) {
				return false;
			}
			if (((AthenaPage)obj).PageRangeCol2!=this._Col2) {
				return false;
			}
			if (((AthenaPage)obj).PageRangeRow2!=this._Row2) {
				return false;
			}
			if (((AthenaPage)obj).CurrentPageNumber!=this._CurrentPageNumber) {
				return false;
			}
			if (((AthenaPage)obj).MaxPageCol!=this._MaxPageCol) {
				return false;
			}
			if (((AthenaPage)obj).MaxPageRow!=this._MaxPageRow) {
				return false;
			}
			if (((AthenaPage)obj).PageOrientation!=this._PageOrientation) {
				return false;
			}
			if (((AthenaPage)obj).PageType!=this._PageType) {
				return false;
			}
			if (((AthenaPage)obj).SheetHeight!=this._SheetHeight) {
				return false;
			}
			if (((AthenaPage)obj).SheetWidth!=this._SheetWidth) {
				return false;
			}
			return true;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode ();
        }

        #endregion
    }
}
