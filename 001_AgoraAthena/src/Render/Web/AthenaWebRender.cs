/*
 * Renders a worksheet into HTML, either as one page or as a grid of pages, along with the cell
 * JSON, grouping JSON, positioned elements and stylesheet that go with it. Each page render goes
 * through setCurrent, which binds the workbook, sheet and page and creates or reuses the shared
 * output buffers. It then writes the cell table through RenderCell and wraps the result in
 * positioned elements, grouping JSON and headers. It finishes by wrapping everything in a full
 * document or by prepending the style block. The first page render also calls CheckFirstRender,
 * which renders the nearby pages and the page template into the same buffer by recursion.
 * _EndCurrent decides whether state is cleared after each page or carried into the next one.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;
using Agora.Athena.Options;
using Agora.Athena.Perf;
using Agora.Athena.Render.Web;

namespace Agora.Athena.Render.Web
{
	#region AthenaWebRender

	/// <summary>
	/// Athena Web Renderer, renders spreadhsheets to HTML
	/// </summary>
	public class AthenaWebRender
	{
		#region Private vars

		/// <summary>
		/// Workbook and sheet bound by setCurrent; both are null between renders once endCurrent
		/// has run.
		/// </summary>
		private AthenaWorkbook _CurrentWB = null;
		private AthenaWorksheet _CurrentWS = null;
		private string _CurrentNodeID = null;
		/// <summary>
		/// Markup for an empty, unstyled cell. setCurrent resets it to null, so RenderCell builds
		/// it once per page and then reuses it.
		/// </summary>
		private string _CurrentBlankCellHTML = null;

		/// <summary>
		/// Carries the workbook, sheet, node and page to the output helpers. It is created on the
		/// first setCurrent, updated in place after that, and set to null when a render ends with
		/// _EndCurrent.
		/// </summary>
		private AthenaWebRenderHelper RenderHelper = null;
		private StylesheetHelper Styler = null;
		private HTMLHelper HTMLer = null;
		private AthenaTypesToHTML Typer = null;

		/// <summary>
		/// When true, each page render ends by emitting styles or a full document and then clearing
		/// the bound state. When false (multi-page batches and CheckFirstRender), pages share
		/// OutHTML, the stylesheet and the positioned elements, and nothing is cleared.
		/// </summary>
		private bool _EndCurrent = true;
		/// <summary>
		/// OutHTML is built both by appending and by inserting at index 0, so the order of the
		/// calls decides the final layout.
		/// </summary>
		private StringBuilder OutHTML = null;
		private AthenaWebRenderCalculonJSON OutCalculonJSON = null;
		private AthenaWebRenderGroupingJSON OutGroupingJSON = null;
		private AthenaWebRenderPositionedEls OutPositionedEls = null;
		private AthenaWebRenderStylesheet OutStyleSheet = null;
		/// <summary>
		/// Pixel heights for grouping rows and for the column-letter row, used by the header tables
		/// and the header stylesheet rules.
		/// </summary>
		private int _GroupingHeaderSize = 13;
		private int _HeaderCellHeight = 17;

		/// <summary>
		/// When true, RenderBaseHTML wraps the page output in a complete document.
		/// </summary>
		private bool _OutputBaseHTML = true;

		/// <summary>
		/// Per-cell caches. RenderCell stores the cell HTML (with style placeholders), the style
		/// strings and the cell JSON on each cell, so a later render can reuse them without
		/// rebuilding the style objects.
		/// </summary>
		private bool _UseDataHolder = true;
		private AthenaWebRenderDataHolder CellHTMLDataHolder = null;
		private AthenaWebRenderDataHolder CellStyleStrDataHolder = null;
		private AthenaWebRenderDataHolder CellDivStyleStrDataHolder = null;
		private AthenaWebRenderDataHolder CellDivStyleStr2DataHolder = null;
		private AthenaWebRenderDataHolder CellSpanStyleStrDataHolder = null;
		private AthenaWebRenderDataHolder CellJSONDataHolder = null;

		private bool _AllowGrouping = false;
		private bool _IsDebug = false;
		private bool _IsPrint = false;
		private bool _IsPrintPreview = false;
		/// <summary>
		/// _IsPrintStartAt is the 1-based page number where printing starts, and 0 means there is
		/// no print window. The row and column fields hold the page that number maps to; the row is
		/// the vertical origin for page margins and outlines.
		/// </summary>
		private int _IsPrintStartAt = 0;
		private int _IsPrintStartAtPageRow = 0;
		private int _IsPrintStartAtPageCol = 0;
		private bool _ShowColHeaders = true;
		private bool _ShowRowHeaders = true;
		/// <summary>
		/// Counts page renders by this instance. CheckFirstRender acts only when the count has just
		/// become 1.
		/// </summary>
		private int _RenderIteration = 0;
		/// <summary>
		/// In template mode, page outlines and headers are rendered instead of the cell table.
		/// </summary>
		private bool _RenderTemplate = false;
		#endregion

		#region Public Vars
		/// <summary>
		/// Reset at the start of every SheetPageToHTML and added to the performance counters at its
		/// end.
		/// </summary>
		public long _renderedCellCount;
		public long _renderedCellErrorCount;
		#endregion

		#region Constructor Destructor

		/// <summary>
		/// Default constructor that assumes development=false
		/// </summary>
		public AthenaWebRender()
		{
			// HTMLer gets the same Styler instance that the renderer keeps.
			Styler = new StylesheetHelper(_IsDebug);
			HTMLer = new HTMLHelper(_IsDebug, Styler);
			Typer = new AthenaTypesToHTML();

			// The holders are created whenever the field default is true. Chained constructors
			// that turn _UseDataHolder off leave them allocated, and RenderCell checks the flag
			// before each use.
			if (_UseDataHolder)
			{
				CellHTMLDataHolder = new AthenaWebRenderDataHolder("", "CellHTML");
				CellStyleStrDataHolder = new AthenaWebRenderDataHolder("", "CellStyleStr");
				CellDivStyleStrDataHolder = new AthenaWebRenderDataHolder("", "CellDivStyleStr");
				CellDivStyleStr2DataHolder = new AthenaWebRenderDataHolder("", "CellDivStyleStr2");
				CellSpanStyleStrDataHolder = new AthenaWebRenderDataHolder("", "CellSpanStyleStr");
				CellJSONDataHolder = new AthenaWebRenderDataHolder("", "CellJSON");
			}
		}

		/// <summary>
		/// More complete constructor used when rendering to workbook
		/// </summary>
		/// <param name="IsDebug"></param>
		/// <param name="UseDataHolder"></param>
		/// <param name="RenderBaseHTML"></param>
		/// <param name="RenderIteration"></param>
		public AthenaWebRender(bool IsDebug, bool UseDataHolder, bool RenderBaseHTML, int RenderIteration)
			: this()
		{
			_IsDebug = IsDebug;
			_UseDataHolder = UseDataHolder;
			_OutputBaseHTML = RenderBaseHTML;
			_RenderIteration = RenderIteration;
		}

		/// <summary>
		/// More complete constructor used when printing
		/// </summary>
		/// <param name="IsDebug"></param>
		/// <param name="UseDataHolder"></param>
		/// <param name="RenderBaseHTML"></param>
		/// <param name="RenderIteration"></param>
		/// <param name="IsPrint"></param>
		/// <param name="IsPrintPreview"></param>
		/// <param name="IsPrintStartAt"></param>
		public AthenaWebRender(
			bool IsDebug, bool UseDataHolder, bool RenderBaseHTML, int RenderIteration, 
			bool IsPrint, bool IsPrintPreview, int IsPrintStartAt)
			: this(IsDebug, UseDataHolder, RenderBaseHTML, RenderIteration)
		{
			// Preview and start page are kept only for print renders, so a non-print instance
			// always has start page 0 and no preview.
			_IsPrint = IsPrint;
			if (_IsPrint)
			{
				_IsPrintPreview = IsPrintPreview;
				_IsPrintStartAt = IsPrintStartAt;
			}
		}

		/// <summary>
		/// More complete constructor used when rendering to HTML
		/// </summary>
		/// <param name="IsDebug"></param>
		/// <param name="RenderTemplate"></param>
		public AthenaWebRender(bool IsDebug, bool RenderTemplate)
			: this(IsDebug, false, false, 0)
		{
			// Chains with holders and base HTML both off, so the output is a fragment with styles
			// prepended rather than a full document.
			_RenderTemplate = RenderTemplate;
		}
		#endregion

		#region Public methods

		#region Main methods
		/// <summary>
		/// Renders a sheet to HTML
		/// </summary>
		/// <param name="Workbook"></param>
		/// <param name="SheetID"></param>
		/// <param name="NodeID"></param>
		/// <returns></returns>
		public string SheetToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID)
		{
			// The page is built from the sheet with a null view area name.
			return SheetPageToHTML(Workbook, SheetID, NodeID, new AthenaPage(Workbook.GetSheet(SheetID), (string)null));
		}

		/// <summary>
		/// Renders a sheet to HTML
		/// </summary>
		/// <param name="Workbook"></param>
		/// <param name="SheetID"></param>
		/// <param name="NodeID"></param>
		/// <returns></returns>
		public string SheetToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, string viewAreaName)
		{
			return SheetPageToHTML(Workbook, SheetID, NodeID, new AthenaPage(Workbook.GetSheet(SheetID), viewAreaName));
		}

		/// <summary>
		/// Renders the Page Headers
		/// </summary>
		/// <param name="Workbook"></param>
		/// <param name="SheetID"></param>
		/// <param name="NodeID"></param>
		/// <param name="HeaderID"></param>
		/// <returns></returns>
		public string SheetPageHeaderToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, string HeaderID, int PageRow, int PageCol, string viewAreaName)
		{
			// Template mode is forced here so that setCurrent computes the last page reach in both
			// directions; the old value is restored afterwards. With _EndCurrent true, OutHTML is
			// a fresh builder. A HeaderID other than rows, cols or shared returns an empty string.
			bool rt = _RenderTemplate;
			_RenderTemplate = true;
			setCurrent(Workbook, SheetID, NodeID, new AthenaPage(Workbook.GetSheet(SheetID), PageRow, PageCol, viewAreaName), new StringBuilder());
			// The header builders are called with isGetHeadingOnly true, which drops their outer
			// wrapper div and shows headers even when the live-mode header option is off.
			AthenaGroupings SheetGroupings = new AthenaGroupings(_CurrentWS, RenderHelper.Page, _AllowGrouping);

			switch (HeaderID)
			{
				case "rows":
					OutHTML.Append(SheetPageRowHeadersToHTML(RenderHelper.Page, SheetGroupings, true));
					break;
				case "cols":
					OutHTML.Append(SheetPageColHeadersToHTML(RenderHelper.Page, SheetGroupings, true));
					break;
				case "shared":
					OutHTML.Append(SheetPageSharedHeadersToHTML(SheetGroupings, true));
					break;
			}
			_RenderTemplate = rt;
			return OutHTML.ToString();
		}

		public string SheetPageTemplatesToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, string viewAreaName)
		{
			// Writes an outline for every page of the sheet, with no print window. Each outline is
			// inserted at the front, so the last page comes first in the output.
			bool rt = _RenderTemplate;
			_RenderTemplate = true;
			setCurrent(Workbook, SheetID, NodeID, new AthenaPage(Workbook.GetSheet(SheetID), viewAreaName), new StringBuilder());
			for (int r = 0; r <= RenderHelper.Page.MaxPageRow; r++)
			{
				for (int c = 0; c <= RenderHelper.Page.MaxPageCol; c++)
				{
					RenderPageBorder(r, c);
				}
			}
			_RenderTemplate = rt;
			return OutHTML.ToString();
		}

		/// <summary>
		/// Renders various pages of a sheet to HTML
		/// </summary>
		/// <param name="Workbook"></param>
		/// <param name="SheetID"></param>
		/// <param name="NodeID"></param>
		/// <param name="PagesArray"></param>
		/// <param name="viewAreaName"></param>
		/// <returns></returns>
		public string SheetPagesToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, ArrayList PagesArray, string viewAreaName)
		{
			// With _EndCurrent off, every page appends to one OutHTML and one stylesheet, and the
			// styles are emitted once after the loop. Each ArrayList item must be an int[] holding
			// {page row, page column}.
			_EndCurrent = false;
			for (int i = 0; i < PagesArray.Count; i++)
			{
				AthenaPage Page = new AthenaPage(Workbook.GetSheet(SheetID), ((int[])PagesArray[i])[0], ((int[])PagesArray[i])[1], viewAreaName);
				SheetPageToHTML(Workbook, SheetID, NodeID, Page);
			}
			_EndCurrent = true;
			RenderStyles();
			return OutHTML.ToString();
		}

		/// <summary>
		/// Renders a page of a sheet to HTML
		/// </summary>
		/// <param name="Workbook"></param>
		/// <param name="SheetID"></param>
		/// <param name="NodeID"></param>
		/// <param name="PageRow"></param>
		/// <param name="PageCol"></param>
		/// <returns></returns>
		public string SheetPageToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, int PageRow, int PageCol, string viewAreaName)
		{
			return SheetPageToHTML(Workbook, SheetID, NodeID, new AthenaPage(Workbook.GetSheet(SheetID), PageRow, PageCol, viewAreaName));
		}
		public string SheetPageToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, int PageRow, int PageCol)
		{
			return SheetPageToHTML(Workbook, SheetID, NodeID, new AthenaPage(Workbook.GetSheet(SheetID), PageRow, PageCol, (string)null));
		}

		/// <summary>
		/// Renders a page of a worksheet to HTML
		/// </summary>
		/// <param name="Workbook"></param>
		/// <param name="NodeID"></param>
		/// <returns></returns>
		private string SheetPageToHTML(AthenaWorkbook Workbook, int SheetID, string NodeID, AthenaPage Page)
		{
			// The counters cover this call only, so each page's totals are reported separately.
			_renderedCellCount = 0;
			_renderedCellErrorCount = 0;

			// Figure out where I should starts
			if (_IsPrint && _IsPrintStartAt > 1 && Page.CurrentPageNumber == 1)
			{
				// Set the pages to where it should start
				Page.CurrentPageRow = _IsPrintStartAt / (Page.MaxPageCol + 1);
				// Pages are counted row by row from 1, with MaxPageCol + 1 pages in each page row.
				// With MaxPageCol 2 (three per row), start page 7 gives row 7 / 3 = 2 with
				// remainder 1, so column 0. Start page 6 gives row 2 with remainder 0, which steps
				// back to row 1 and the last column, 2.
				if (_IsPrintStartAt - (Page.CurrentPageRow * (Page.MaxPageCol + 1)) == 0)
				{
					Page.CurrentPageRow -= 1;
					Page.CurrentPageCol = Page.MaxPageCol;
				}
				else
				{
					Page.CurrentPageCol = _IsPrintStartAt - (Page.CurrentPageRow * (Page.MaxPageCol + 1)) - 1;
				}

				// Remembered so that margins and outlines are measured from the start page's row,
				// which puts that page at the top.
				_IsPrintStartAtPageRow = Page.CurrentPageRow;
				_IsPrintStartAtPageCol = Page.CurrentPageCol;
			}

			// Must come before anything that reads RenderHelper, OutStyleSheet, OutHTML or the
			// sheet options, because it creates or rebinds all of them.
			setCurrent(Workbook, SheetID, NodeID, Page, new StringBuilder());

			AthenaGroupings SheetGroupings = new AthenaGroupings(_CurrentWS, Page, _AllowGrouping);

			// 2 when any header or grouping is shown, otherwise 0. It is passed as the depth
			// argument to the tag helpers that write the data table.
			int HeadersOffset = ((_ShowColHeaders || _ShowRowHeaders || SheetGroupings.HasGrouping) ? 2 : 0);

			if (Workbook.AthenaOptions.IsSinglePageMode || _RenderTemplate)
			{
				// Style 0 supplies the default cell borders and the inner div style used by plain
				// cells in the shared stylesheet.
				AthenaWebRenderStylesheetCell Cell00 = new AthenaWebRenderStylesheetCell(RenderHelper, _CurrentWB.FormatManager.Styles[0], true, -1, -1);
				OutStyleSheet.Add(".dataTable .dc,.dataTable .db", Styler.GetStyleFromStr(Cell00.CellStyleStr, "border-bottom", false));
				OutStyleSheet.Add(".dataTable .dc,.dataTable .dr", Styler.GetStyleFromStr(Cell00.CellStyleStr, "border-right", false));
				OutStyleSheet.Add(".dataTable .df div", Cell00.CellDivStyleStr);

				// The header height is (levels + 1) × 13 + 17 when grouping exists. For example,
				// MaxColLevel 2 gives 3 × 13 + 17 = 56px, and no column grouping gives 17px. The
				// row header width uses a 46px base, so MaxRowLevel 1 gives 2 × 13 + 46 = 72px.
				OutStyleSheet.Add("#colHead,#sharedHead", "height:" + (((SheetGroupings.MaxColLevel + (SheetGroupings.MaxColLevel > 0 ? 1 : 0)) * _GroupingHeaderSize) + 17) + "px;");
				OutStyleSheet.Add("#rowHead,#sharedHead", "width:" + (((SheetGroupings.MaxRowLevel + (SheetGroupings.MaxRowLevel > 0 ? 1 : 0)) * _GroupingHeaderSize) + 31 + 15) + "px;");
				OutStyleSheet.Add("#pane,#paneTab", "display:none");

				// Headers are hidden in live mode unless the sheet opts in, and are always hidden
				// when the sheet turns them off.
				if ((Workbook.AthenaOptions.CalculationMode == AthenaCalculationModes.Live && !_CurrentWS.Options.ShowRowColumnHeadersInLiveMode) || !_ShowColHeaders)
				{
					OutStyleSheet.Add("#colWrap,#sharedHead", "display:none;");
				}
				if ((Workbook.AthenaOptions.CalculationMode == AthenaCalculationModes.Live && !_CurrentWS.Options.ShowRowColumnHeadersInLiveMode) || !_ShowRowHeaders)
				{
					OutStyleSheet.Add("#rowHead,#sharedHead", "display:none;");
				}
			}

			if (_RenderTemplate)
			{
				// The closing div goes in first. RenderPageBorder then inserts each outline at the
				// front, and the opening pageT div is inserted last, so every outline ends up
				// inside it in reverse page order.
				OutHTML.Insert(0, HTMLer.DivTag(true));
				int pageNumber = 0;
				bool hasPrintStartAt = false;
				for (int r = 0; r <= Page.MaxPageRow; r++)
				{
					for (int c = 0; c <= Page.MaxPageCol; c++)
					{
						// In print mode with a start page, only a window of 40 pages is outlined;
						// start 41 covers pages 41 to 80.
						if (_IsPrint && _IsPrintStartAt > 0)
						{
							pageNumber = Page.calcPageNumber(r, c);
							if (pageNumber < _IsPrintStartAt || pageNumber > (_IsPrintStartAt + 40) - 1)
							{
								hasPrintStartAt = true;
							}
							else
							{
								hasPrintStartAt = false;
							}
						}
						if (!hasPrintStartAt)
						{
							RenderPageBorder(r, c);
						}
					}
				}
				OutHTML.Insert(0, HTMLer.DivTag(HTMLer.newAttributeArray("id=pageT")));
			}
			else
			{
				// In single page mode the table sits in a scrolling wrapper whose width is the
				// page's column range plus 16px.
				if (Workbook.AthenaOptions.IsSinglePageMode)
				{
					OutHTML.Append(HTMLer.DivTag(HeadersOffset, HTMLer.newAttributeArray("id=dataTable" + _RenderIteration + "Overflow,style=width:" + (AthenaWorksheet.GetColumnRangeWidth(_CurrentWS, Page.PageRangeCol1, Page.PageRangeCol2) + 2 + 14) + "px;")));
				}

				// Paged tables get a per-page id and a margin. The top margin is this page row's
				// break pixel minus that of the print start row, and the left margin is the page
				// column's break pixel.
				OutHTML.Append(HTMLer.TableTag(
					HTMLer.newAttributeArray(
						"id=" + (!_RenderTemplate ? 
							"dataTable" + (_CurrentWB.AthenaOptions.IsSinglePageMode ? "" : "_" + Page.ToString()) : 
							"templateTable") +
						",class=dataTable" + (_CurrentWS.Options.ShowGridlines ? "" : " GridLinesHide") +
						(_CurrentWB.AthenaOptions.IsSinglePageMode ? 
							"" : 
							",style=margin:" + (Page.PageRowBreakPixel(Page.CurrentPageRow) - RenderHelper.Page.PageRowBreakPixel(_IsPrintStartAtPageRow)).ToString() + "px 0 0 " + Page.PageColumnBreakPixel(Page.CurrentPageCol).ToString() + "px;")
					), HeadersOffset));

				// Declare grouping Vars
				AthenaGrouping Group = null;

				// Column Group
				for (int c = Page.PageRangeCol1; c <= Page.PageRangeCol2; c++)
				{
					// Top Grouping
					if (_AllowGrouping && SheetGroupings.HasColumnGrouping)
					{
						// RowColGroupsToHTML returns the group still open after column c, or null.
						// Passing it back in on the next column tracks nesting across the page.
						Group = SheetGroupings.RowColGroupsToHTML(RenderHelper, c, Group, AthenaGroupingTypes.Column, (Group == null ? 0 : Group.Level), HeadersOffset);
						OutHTML.Append(SheetGroupings.GetColumnGroupingPreHTML(c));
					}
					else if (c == Page.PageRangeCol1)
					{
						// Without grouping, one colgroup opens before the first column. Each
						// column then gets a col with its width, or 1px and the class hiddenRowCol
						// when the column is defined and hidden.
						OutHTML.Append(HTMLer.TableColGroupTag(false, HeadersOffset));
					}

					// Column width
					OutHTML.Append(HTMLer.TableColTag(HeadersOffset + 1,
						HTMLer.newAttributeArray(
							"style=width:" + ((_CurrentWS.IsColumnDefined(c) && !_CurrentWS.GetColumnAt(c).IsVisible) ? "1px" : _CurrentWS.GetColumnWidthAt(c).ToString() + "px") + ";" +
							((_CurrentWS.IsColumnDefined(c) && !_CurrentWS.GetColumnAt(c).IsVisible) ? ",class=hiddenRowCol" : ""))));
				}

				// Tail column grouping
				int CorrectPageRangeCol2 = Page.PageRangeCol2;
				// Groups still open at the page's last column are closed by calling past
				// PageRangeCol2 until no group is returned.
				while (Group != null)
				{
					Group = SheetGroupings.RowColGroupsToHTML(RenderHelper, CorrectPageRangeCol2++, Group, AthenaGroupingTypes.Column, Group.Level, HeadersOffset);
				}
				// Cleared so the row pass starts with no open group.
				Group = null;

				OutHTML.Append(HTMLer.TableColGroupTag(true, HeadersOffset));

				// Row Group
				for (int r = Page.PageRangeRow1; r <= Page.PageRangeRow2; r++)
				{
					// Top grouping control
					if (_AllowGrouping && SheetGroupings.HasRowGrouping)
					{
						// Same group tracking as for columns, applied row by row.
						Group = SheetGroupings.RowColGroupsToHTML(RenderHelper, r, Group, AthenaGroupingTypes.Row, (Group == null ? 0 : Group.Level), HeadersOffset);
						OutHTML.Append(SheetGroupings.GetRowGroupingPreHTML(r));
					}
					else if (r == Page.PageRangeRow1)
					{
						OutHTML.Append(HTMLer.TableTBodyTag(false, HeadersOffset));
					}

					//Row
					if (_IsDebug)
					{
						OutHTML.Append(HTMLer.Comment("Start Row " + (r + 1), HeadersOffset));
					}
					// A defined hidden row gets height 2; an undefined row counts as visible and
					// uses the sheet's row height.
					OutHTML.Append(
						HTMLer.TableRowTag(false, HTMLer.newAttributeArray("height=" +
							((_CurrentWS.IsRowDefined(r)) && (!_CurrentWS.GetRowAt(r).IsVisible) ? "2" : _CurrentWS.GetRowHeightAt(r).ToString())
							), HeadersOffset));

					// Visible row: each visible column gets a rendered cell, and each hidden
					// column gets an empty placeholder cell.
					if ((!_CurrentWS.IsRowDefined(r)) || (_CurrentWS.IsRowDefined(r) && _CurrentWS.GetRowAt(r).IsVisible))
					{
						for (int c = Page.PageRangeCol1; c <= Page.PageRangeCol2; c++)
						{
							if ((!_CurrentWS.IsColumnDefined(c)) || (_CurrentWS.IsColumnDefined(c) && _CurrentWS.GetColumnAt(c).IsVisible))
							{
								// A defined cell that IsDefault is passed as null, so it renders
								// as a blank cell and can share the cached blank markup.
								OutHTML.Append(RenderCell((_CurrentWS.IsCellDefined(r, c) && !_CurrentWS.GetCellAt(r, c).IsDefault()) ? _CurrentWS.GetCellAt(r, c) : null, r, c));
							}
							else // Column has a width of 1px, so we need to draw an empty cell ala Render cell being null
							{
								// The empty cell keeps the row lined up with the col list even
								// though the column is hidden.
								OutHTML.Append(HTMLer.TableCellTag(false, 3));
								OutHTML.Append(HTMLer.TableCellTag(true, 3));
							}
						}
					}
					else
					{
						// Row has a height of 1px, so we need to draw an empty cell ala Render cell being null for the whole row
						OutHTML.Append(HTMLer.TableCellTag(false, HTMLer.newAttributeArray("colSpan=" + (Page.PageRangeCol2 - Page.PageRangeCol1 + 1) + ",class=hiddenRowCol"), 3));
						OutHTML.Append(HTMLer.TableCellTag(true, 3));
					}
					OutHTML.Append(HTMLer.TableRowTag(true, HeadersOffset));
					if (_IsDebug)
					{
						OutHTML.Append(HTMLer.Comment("End Row " + (r + 1), HeadersOffset));
					}
				}

				// Tail
				int CorrectPageRangeRow2 = Page.PageRangeRow2;
				// Closes row groups still open at the page's last row, as the column tail did.
				while (Group != null)
				{
					Group = SheetGroupings.RowColGroupsToHTML(RenderHelper, CorrectPageRangeRow2++, Group, AthenaGroupingTypes.Row, Group.Level, HeadersOffset);
				}
				OutHTML.Append(HTMLer.TableTBodyTag(true, HeadersOffset));

				// An empty tfoot is always written.
				OutHTML.Append(HTMLer.TableTFootTag(false, HeadersOffset));
				OutHTML.Append(HTMLer.TableTFootTag(true, HeadersOffset));

				OutHTML.Append(HTMLer.TableTag(true, HeadersOffset));
			}

			if (Workbook.AthenaOptions.IsSinglePageMode || _RenderTemplate)
			{
				if (!_IsPrint)
				{
					// The editing overlays (cell editor, range outline and formula range outline
					// with its four corners) are added only to interactive renders of a single
					// page or a template.
					OutPositionedEls.Append(0, 0, HTMLer.DivTag(HTMLer.newAttributeArray("id=cellEdit,style=display:none;"))
										  + HTMLer.SpanTag(false) + HTMLer.InputTag(0, "text", "cellEditInput", "") + HTMLer.SpanTag(true) + HTMLer.DivTag(true),
						TextboxTypes.CellEditDiv);

					OutPositionedEls.Append(0, 0, HTMLer.DivTag(HTMLer.newAttributeArray("id=range,style=display:none;"))
											   + HTMLer.SpanTag(false) + HTMLer.SpanTag(true) + HTMLer.DivTag(true),
						TextboxTypes.RangeSelectDiv);

					OutPositionedEls.Append(0, 0, HTMLer.DivTag(HTMLer.newAttributeArray("id=formulaRange,style=display:none;"))
											  + HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=tl")) + HTMLer.SpanTag(true)
											  + HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=tr")) + HTMLer.SpanTag(true)
											  + HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=br")) + HTMLer.SpanTag(true)
											  + HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=bl")) + HTMLer.SpanTag(true)
											  + HTMLer.DivTag(true),
						TextboxTypes.RangeSelectDiv);
				}
			}


			// The insertions below run in the reverse of the final order, which is: positioned
			// elements, then grouping JSON, then prompts, then the table.
			if (!_RenderTemplate)
			{
				if (Workbook.AthenaOptions.IsSinglePageMode)
				{
					OutHTML.Append(HTMLer.DivTag(true, HeadersOffset));
				}

				OutPositionedEls.AppendSheetImages(RenderHelper);

				if (!_IsPrint)
				{
					if (Workbook.AthenaOptions.IsSinglePageMode)
					{
						OutHTML.Insert(0, Typer.AthenaPromptsToHTML(_CurrentWB, _CurrentWS, HTMLer));
					}

					if (_CurrentWB.AthenaOptions.IsSinglePageMode)
					{
						// Single page mode also passes header visibility and grouping depth along
						// with the tooltips, positioned elements and cell JSON; paged mode leaves
						// those out.
						OutHTML.Insert(0, OutGroupingJSON.ToString(RenderHelper, SheetGroupings, _ShowRowHeaders, _ShowColHeaders, OutPositionedEls.ToHiddenToolTipsJSONString(RenderHelper), OutPositionedEls.ToPositionedElJSONString(RenderHelper), OutCalculonJSON.ToString(RenderHelper, false), SheetGroupings.MaxRowLevel, SheetGroupings.MaxColLevel));
					}
					else
					{
						OutHTML.Insert(0, OutGroupingJSON.ToString(RenderHelper, SheetGroupings, OutPositionedEls.ToHiddenToolTipsJSONString(RenderHelper), OutPositionedEls.ToPositionedElJSONString(RenderHelper), OutCalculonJSON.ToString(RenderHelper, false)));
					}
				}

				//If we are not rendering page template, add it to the beginning
				OutHTML.Insert(0, OutPositionedEls.ToDivsString(RenderHelper));
			}
			else
			{
				if (!_IsPrint)
				{
					OutHTML.Insert(0, Typer.AthenaPromptsToHTML(_CurrentWB, _CurrentWS, HTMLer));
					// Template renders always get the prompts and grouping JSON when not printing,
					// and the cell JSON is written with true here, where the page path uses false.
					OutHTML.Insert(0, OutGroupingJSON.ToString(RenderHelper, SheetGroupings, _ShowRowHeaders, _ShowColHeaders, OutPositionedEls.ToHiddenToolTipsJSONString(RenderHelper), OutPositionedEls.ToPositionedElJSONString(RenderHelper), OutCalculonJSON.ToString(RenderHelper, true), SheetGroupings.MaxRowLevel, SheetGroupings.MaxColLevel));
				}
				OutHTML.Insert(0, OutPositionedEls.ToDivsString(RenderHelper));
			}

			/* Put any headers in place, if this is a single page wb*/
			if (_RenderTemplate || Workbook.AthenaOptions.IsSinglePageMode)
			{
				// Headers wrap whatever OutHTML holds at this point, so they are built after
				// everything else on the page.
				SheetPageRenderTableHeaders(Page, SheetGroupings);
			}

			// Incremented before CheckFirstRender, so the first page render reaches it with the
			// value 1.
			_RenderIteration++;
			CheckFirstRender(Page);

			// A full document takes precedence. Otherwise styles are prepended only when this
			// render ends the batch, so a batch gets a single style block.
			if (_OutputBaseHTML)
			{
				RenderBaseHTML();
			}
			else if (_EndCurrent)
			{
				RenderStyles();
			}
			if (_EndCurrent)
			{
				// endCurrent clears the bound state but leaves OutHTML alone, and OutHTML is
				// returned below. RenderBaseHTML above needs _CurrentWS and RenderHelper, so it
				// must run before this.
				endCurrent();
				RenderHelper = null;
			}
			// The counters reflect the values left after any nested renders started from
			// CheckFirstRender.
			AthenaPerformance.IncrementBy("Agora.Athena", "Rendered Cell Count", _renderedCellCount);
			AthenaPerformance.IncrementBy("Agora.Athena", "Rendered Cell Error Count", _renderedCellErrorCount);

			return OutHTML.ToString();

		}
		#endregion

		#region Setters

		/// <summary>
		/// Calls setCurrent with a null workbook. That clears the sheet, JSON, positioned elements
		/// and stylesheet and resets header visibility, but leaves OutHTML and the node id as they
		/// are.
		/// </summary>
		private void endCurrent()
		{
			setCurrent(null, 0, null, null, null);
		}


		/// <summary>
		/// Binds a workbook, sheet and page and prepares the per-page outputs; a null workbook
		/// clears them instead. It throws when the sheet id is not in the workbook. Page must be
		/// non-null whenever a workbook is given, because its reach and ranges are read here.
		/// </summary>
		public void setCurrent(AthenaWorkbook WorkBook, int SheetID, string NodeID, AthenaPage Page, StringBuilder ExistingOutHTML)
		{
			_CurrentWB = WorkBook;

			if (_CurrentWB != null)
			{
				if (_CurrentWB.ContainsSheet(SheetID))
				{
					_CurrentWS = _CurrentWB.GetSheet(SheetID);
				}
				else
				{
					throw new Exception("Worksheet " + SheetID + " not found in Workbook " + _CurrentWB.Title + ".");
				}

				_CurrentNodeID = NodeID;
				_CurrentBlankCellHTML = null;

				// In paged mode, template renders compute the last reach in both directions.
				// Ordinary pages compute it only when they sit in the last page row or column.
				if (!WorkBook.AthenaOptions.IsSinglePageMode)
				{
					if (_RenderTemplate)
					{
						Page.CalcLastPageRowReach(true);
						Page.CalcLastPageColumnReach(true);
					}
					else
					{
						if (Page.CurrentPageRow == Page.MaxPageRow)
						{
							Page.CalcLastPageRowReach(true);
						}
						if (Page.CurrentPageCol == Page.MaxPageCol)
						{
							Page.CalcLastPageColumnReach(true);
						}
					}
				}
				else
				{
					Page.CalcSinglePageModeFinalBreaks();
				}

				// During a batch the existing OutHTML keeps growing, so ExistingOutHTML is used
				// only for a fresh render or the very first one.
				if (_EndCurrent || OutHTML == null)
				{
					OutHTML = ExistingOutHTML;
				}
				// Cell JSON is sized to the page's row and column span, offset by its first row
				// and column, and rebuilt for every page.
				OutCalculonJSON = new AthenaWebRenderCalculonJSON(Page.PageRangeRow2 - Page.PageRangeRow1 + 1, Page.PageRangeCol2 - Page.PageRangeCol1 + 1, Page.PageRangeRow1, Page.PageRangeCol1);
				OutGroupingJSON = new AthenaWebRenderGroupingJSON();

				// For a fresh render, the positioned elements and the stylesheet are rebuilt. In a
				// batch, the positioned elements are only re-keyed with the new page suffix and
				// the stylesheet keeps growing. Both tests look at OutStyleSheet, which is created
				// just below.
				if (_EndCurrent || OutStyleSheet == null)
				{
					OutPositionedEls = new AthenaWebRenderPositionedEls(_CurrentWS.RowCount, _CurrentWS.ColumnCount, (!(_CurrentWB.AthenaOptions.IsSinglePageMode) && !(_RenderTemplate)) ? "_" + Page.ToString() : "");
				}
				else
				{
					OutPositionedEls.ReInitForNewPage((!(_CurrentWB.AthenaOptions.IsSinglePageMode) && !(_RenderTemplate)) ? "_" + Page.ToString() : "");
				}

				if (_EndCurrent || OutStyleSheet == null)
				{
					OutStyleSheet = new AthenaWebRenderStylesheet(_IsDebug, (!_CurrentWB.AthenaOptions.IsSinglePageMode) && !(_RenderTemplate) ? Page.ToString() : "");
				}

				// The helper is reused across pages, so only its bound workbook, sheet, node and
				// page are swapped.
				if (RenderHelper == null)
				{
					RenderHelper = new AthenaWebRenderHelper(_CurrentWB, _CurrentWS, _CurrentNodeID, Page, Styler, HTMLer, Typer, 0);
				}
				else
				{
					RenderHelper.CurrentWB = _CurrentWB;
					RenderHelper.CurrentWS = _CurrentWS;
					RenderHelper.CurrentNodeID = _CurrentNodeID;
					RenderHelper.Page = Page;
				}

				// Header visibility always comes from the bound sheet's options and overwrites any
				// earlier value.
				_ShowRowHeaders = _CurrentWS.Options.ShowRowHeaders;
				_ShowColHeaders = _CurrentWS.Options.ShowColumnHeaders;
			}
			else
			{
				_CurrentWS = null;
				_CurrentBlankCellHTML = null;
				OutCalculonJSON = null;
				OutGroupingJSON = null;
				OutPositionedEls = null;
				OutStyleSheet = null;
				_ShowRowHeaders = true;
				_ShowColHeaders = true;
			}
		}
		#endregion

		#endregion

		#region Private methods
		/// <summary>
		/// After the first page render of a paged or print workbook, renders the surrounding pages
		/// and the page template into the same output. Interactive mode renders a 3×3 block
		/// starting at the current page; for example, first page (0,0) with MaxPageRow 1 and
		/// MaxPageCol 5 adds (0,1), (0,2), (1,0), (1,1) and (1,2). Print mode renders every page
		/// from the current page row to the last, across all columns, within the 40-page start
		/// window.
		/// </summary>
		private void CheckFirstRender(AthenaPage Page)
		{
			if (!_CurrentWB.AthenaOptions.IsSinglePageMode || _IsPrint)
			{
				if (_RenderIteration == 1)
				{
					// Base HTML and _EndCurrent are turned off so the nested renders append to the
					// same buffer and stylesheet. The nested calls raise _RenderIteration past 1,
					// so they never re-enter this block.
					bool outputBaseHTML = _OutputBaseHTML;
					_EndCurrent = false;
					_OutputBaseHTML = false;

					int currentPageRow = Page.CurrentPageRow;
					int currentPageCol = (_IsPrint ? 0 : Page.CurrentPageCol);
					int pageRowReach = (_IsPrint ? Page.MaxPageRow : currentPageRow + 2);
					int pageColReach = (_IsPrint ? Page.MaxPageCol : currentPageCol + 2);
					int pageNumber = 0;
					bool hasPrintStartAt = false;
					for (int r = currentPageRow; r <= pageRowReach; r++)
					{
						for (int c = currentPageCol; c <= pageColReach; c++)
						{
							if (_IsPrint && _IsPrintStartAt > 0)
							{
								pageNumber = Page.calcPageNumber(r, c);
								if (pageNumber < _IsPrintStartAt || pageNumber > _IsPrintStartAt + 40 - 1)
								{
									hasPrintStartAt = true;
								}
								else
								{
									hasPrintStartAt = false;
								}
							}

							// Skips the page the outer call already rendered. In print mode the
							// check compares against Page.CurrentPageCol, which the loop itself
							// updates after each nested render.
							if ((r == currentPageRow) && (c == (_IsPrint ? Page.CurrentPageCol : currentPageCol)))
							{
								continue;
							}
							// Positions beyond the last page row or column are skipped, which
							// trims the 3×3 block near the sheet's edges.
							if (!hasPrintStartAt && (Page.MaxPageRow >= r && Page.MaxPageCol >= c))
							{
								// Page is changed in place, so the caller's page object ends on
								// the last page rendered.
								Page.CurrentPageRow = r;
								Page.CurrentPageCol = c;

								SheetPageToHTML(
									_CurrentWB,
									_CurrentWS.SheetID,
									_CurrentNodeID,
									Page);
							}
						}
					}

					// The template pass adds page outlines and headers; SheetToHTML builds a new
					// page from the view area name.
					_RenderTemplate = true;
					SheetToHTML(_CurrentWB, _CurrentWS.SheetID, _CurrentNodeID, Page.ViewAreaName);
					_RenderTemplate = false;

					// Restores the caller's settings so the outer SheetPageToHTML finishes with
					// base HTML or styles and then clears the state.
					_OutputBaseHTML = outputBaseHTML;
					_EndCurrent = true;
				}
			}
		}

		/// <summary>
		/// Builds one td (with nested div and span) for a cell, registers its styles and JSON, and
		/// returns the markup. Cell is null for empty or default cells.
		/// </summary>
		public string RenderCell(AthenaCell Cell, int r, int c)
		{
			_renderedCellCount++;

			// Style precedence is cell, then row, then column, then 0. For example, cell style 0,
			// row style 5 and column style 9 give 5.
			int CellStyleLookup =
				(Cell != null && Cell.Style > 0) ?
					Cell.Style :
						(_CurrentWS.IsRowDefined(r) && _CurrentWS.GetRowAt(r).Style > 0) ?
							_CurrentWS.GetRowAt(r).Style :
							(_CurrentWS.IsColumnDefined(c) && _CurrentWS.GetColumnAt(c).Style > 0) ?
								_CurrentWS.GetColumnAt(c).Style :
								0;

			// Cached path. The stored HTML holds **CS**, **CDS** and **CDS2** placeholders, and
			// each is replaced by the class name that OutStyleSheet.Add returns, which also
			// registers the rule in the current stylesheet. tipCell is already in the cached
			// markup, so tooltips are added with a null style.
			if (_UseDataHolder && Cell != null && Cell.Retreive(CellHTMLDataHolder))
			{
				string CellHTML = CellHTMLDataHolder.Value;
				if (Cell.Retreive(CellStyleStrDataHolder))
				{
					CellHTML = CellHTML.Replace("**CS**", OutStyleSheet.Add(".cs" + CellStyleLookup, CellStyleStrDataHolder.Value));
				}
				if (Cell.Retreive(CellDivStyleStrDataHolder))
				{
					CellHTML = CellHTML.Replace("**CDS**", OutStyleSheet.Add(".cds" + CellStyleLookup + (Cell.IsOverrideColor ? "o" : ""), CellDivStyleStrDataHolder.Value));
				}
				if (Cell.Retreive(CellDivStyleStr2DataHolder))
				{
					// The stored value is the class name and the style joined at the first '|';
					// "A|B" gives the name "A" and the style "B".
					int loc = CellDivStyleStr2DataHolder.Value.IndexOf("|");
					CellHTML = CellHTML.Replace("**CDS2**", OutStyleSheet.Add(CellDivStyleStr2DataHolder.Value.Substring(0, loc), CellDivStyleStr2DataHolder.Value.Substring(loc + 1, CellDivStyleStr2DataHolder.Value.Length - loc - 1)));
				}

				if (Cell != null)
				{
					RenderCellToolTips(Cell, null);
				}

				if (Cell.Retreive(CellJSONDataHolder))
				{
					// Cell JSON is placed at page-relative coordinates: row 105 on a page whose
					// first row is 100 goes to row 5.
					OutCalculonJSON.Append(r - RenderHelper.Page.PageRangeRow1, c - RenderHelper.Page.PageRangeCol1, CellJSONDataHolder.Value);
				}

				return CellHTML;
			}


			StringBuilder CellHTML2 = new StringBuilder();

			// Unstyled empty cells reuse the first such cell built on this page.
			if (Cell == null && CellStyleLookup == 0 && _CurrentBlankCellHTML != null)
			{
				return _CurrentBlankCellHTML;
			}

			AthenaWebRenderStylesheetCell CellStyle = null;
			AthenaWebRenderCellAutospan Autospanner = null;

			// The first unstyled empty cell on a page uses a default style and autospan with no
			// cell behind them.
			if (Cell == null && CellStyleLookup == 0 && _CurrentBlankCellHTML == null)
			{
				CellStyle = new AthenaWebRenderStylesheetCell();
				Autospanner = new AthenaWebRenderCellAutospan();
			}
			else
			{
				if (CellStyleLookup > 0)
				{
					CellStyle = new AthenaWebRenderStylesheetCell(RenderHelper, _CurrentWB.FormatManager.Styles[CellStyleLookup], false, (_RenderTemplate ? -1 : r), (_RenderTemplate ? -1 : c));
				}
				else
				{
					CellStyle = new AthenaWebRenderStylesheetCell();
				}

				// Autospan is worked out from the cell and its style and is later used to flag
				// overflow in the JSON.
				Autospanner = new AthenaWebRenderCellAutospan(RenderHelper, Cell, r, c, CellStyle, _IsDebug);

				if (Cell != null)
				{
					// Tooltips run before the td is written, so the tipCell class they add ends up
					// in the markup.
					RenderCellToolTips(Cell, CellStyle);
				}
			}

			// With holders on and a real cell, placeholders are written instead of class names, so
			// the cached HTML can be bound to any later stylesheet. Otherwise the class is
			// registered right away.
			CellHTML2.Append(HTMLer.TableCellTag(false,
				HTMLer.newAttributeArray(
					"class=" + CellStyle.CellClassName + (CellStyle.CellStyleStr.Length > 0 ? " " + ((_UseDataHolder && Cell != null) ? "**CS**" : OutStyleSheet.Add(".cs" + CellStyleLookup, CellStyle.CellStyleStr)) : "")
				), RenderHelper.Tabs + 1));

			CellHTML2.Append(HTMLer.DivTag(false, 0,
				HTMLer.newAttributeArray(
					"class=" + CellStyle.CellDivClassName + (CellStyle.CellDivStyleStr.Length > 0 ? " " + ((_UseDataHolder && Cell != null) ? "**CDS**" : OutStyleSheet.Add(".cds" + CellStyleLookup + (CellStyle.IsColorOveride ? "o" : ""), CellStyle.CellDivStyleStr)) : "") +
					(CellStyle.CellDivStyleStr2.Length > 0 ? " " + ((_UseDataHolder && Cell != null) ? "**CDS2**" : OutStyleSheet.Add(CellStyle.CellDivStyleStr2ClassName, CellStyle.CellDivStyleStr2)) : "")
				), false));
			// Styles that need a second div get an extra wrapper inside the first.
			if (CellStyle.NeedsSecondDiv)
			{
				CellHTML2.Append(HTMLer.DivTag(false));
			}
			CellHTML2.Append(HTMLer.SpanTag(false, (Dictionary<string, string>)null));
			if (Cell != null && Cell.HasLink)
			{
				// Links open in a new window and take the style's fore colour through a .chs
				// class.
				CellHTML2.Append(HTMLer.LinkTag(Cell.LinkURL, "_blank", (string)null, OutStyleSheet.Add(".chs" + CellStyleLookup, "color:" + CellStyle.ForeColor)));
			}
			if (Cell != null && !Cell.IsBlank)
			{
				// The display text is escaped before it goes into the span.
				CellHTML2.Append(HTMLer.escapeHTML(Cell.GetDisplay()));
			}
			if (Cell != null && Cell.HasLink)
			{
				CellHTML2.Append(HTMLer.LinkTag(true));
			}
			CellHTML2.Append(HTMLer.SpanTag(true));
			if (CellStyle.NeedsSecondDiv)
			{
				CellHTML2.Append(HTMLer.DivTag(true));
			}
			CellHTML2.Append(HTMLer.DivTag(true, false));
			CellHTML2.Append(HTMLer.TableCellTag(true, RenderHelper.Tabs + 1));

			// Write out any formatting that is needed
			StringBuilder CellJSON = new StringBuilder();
			// CellJSON collects comma-separated keys, and debug mode adds a line break between
			// them. Fmt carries the format string when the cell has a format.
			if (Cell != null && Cell.Format > 0)
			{
				if (CellJSON.Length > 0)
				{
					CellJSON.Append(",");
					if (_IsDebug)
					{
						CellJSON.Append("\n\r");
					}
				}
				CellJSON.Append(HTMLer.JSONObjectKey(3, "Fmt", _CurrentWB.FormatManager.Formats[Cell.Format], false, true));
			}
			// The formula is written when it is not blank and either a format is set or the
			// formula starts with '='.
			if (Cell != null && ((Cell.Format > 0 && !Cell.IsBlankFormula) || (!Cell.IsBlankFormula && Cell.Formula.IndexOf("=") == 0)))
			{
				if (CellJSON.Length > 0)
				{
					CellJSON.Append(",");
					if (_IsDebug)
					{
						CellJSON.Append("\n\r");
					}
				}
				CellJSON.Append(HTMLer.JSONObjectKey(3, "For", HTMLer.escapeHTML(Cell.Formula), false));
			}
			if (Cell != null && Cell.Dependants.Count > 0)
			{
				if (CellJSON.Length > 0)
				{
					CellJSON.Append(",");
					if (_IsDebug)
					{
						CellJSON.Append("\n\r");
					}
				}
				CellJSON.Append(Typer.AthenaCellDependantsTOJSON(HTMLer, _CurrentWB, Cell.Dependants));
			}
			if (Cell != null && Cell.PresedentCount > 0)
			{
				if (CellJSON.Length > 0)
				{
					CellJSON.Append(",");
					if (_IsDebug)
					{
						CellJSON.Append("\n\r");
					}
				}
				CellJSON.Append(Typer.AthenaCellPresedentsCountTOJSON(HTMLer, Cell.Presedents));
			}
			// Over is flagged when the content spans into neighbouring cells on either side.
			if (Cell != null && (Autospanner.AutoSpanLeft > 0 || Autospanner.AutoSpanRight > 0))
			{
				if (CellJSON.Length > 0)
				{
					CellJSON.Append(",");
					if (_IsDebug)
					{
						CellJSON.Append("\n\r");
					}
				}
				CellJSON.Append(HTMLer.JSONObjectKey(3, "Over", true.ToString(), false));
			}
			// Merge is written as [rows,cols,merged], for example [2,3,true].
			if (Cell != null && (CellStyle.IsMerged || CellStyle.MergedRows > 0 || CellStyle.MergedCols > 0))
			{
				if (CellJSON.Length > 0)
				{
					CellJSON.Append(",");
					if (_IsDebug)
					{
						CellJSON.Append("\n\r");
					}
				}
				CellJSON.Append(HTMLer.JSONObjectKey(3, "Merge", HTMLer.JSONArray(false) + CellStyle.MergedRows + "," + CellStyle.MergedCols + "," + CellStyle.IsMerged.ToString().ToLower() + HTMLer.JSONArray(true), false, false, false, true));
			}
			// Cells with nothing to report add no JSON entry.
			if (CellJSON.Length > 0)
			{
				OutCalculonJSON.Append(r - RenderHelper.Page.PageRangeRow1, c - RenderHelper.Page.PageRangeCol1, CellJSON.ToString());
			}

			// The raw HTML is stored before the placeholders are replaced, so the cache keeps
			// them; the replaced copy is what this call returns.
			if (Cell != null && _UseDataHolder)
			{
				CellHTMLDataHolder.Value = CellHTML2.ToString();

				Cell.Store(CellHTMLDataHolder);

				if (CellStyle.CellStyleStr.Length > 0)
				{
					CellHTML2 = CellHTML2.Replace("**CS**", OutStyleSheet.Add(".cs" + CellStyleLookup, CellStyle.CellStyleStr));

					CellStyleStrDataHolder.Value = CellStyle.CellStyleStr;
					Cell.Store(CellStyleStrDataHolder);
				}
				if (CellStyle.CellDivStyleStr.Length > 0)
				{
					CellHTML2 = CellHTML2.Replace("**CDS**", OutStyleSheet.Add(".cds" + CellStyleLookup + (CellStyle.IsColorOveride ? "o" : ""), CellStyle.CellDivStyleStr));

					CellDivStyleStrDataHolder.Value = CellStyle.CellDivStyleStr;
					Cell.Store(CellDivStyleStrDataHolder);
				}
				if (CellStyle.CellDivStyleStr2.Length > 0)
				{
					CellHTML2 = CellHTML2.Replace("**CDS2**", OutStyleSheet.Add(CellStyle.CellDivStyleStr2ClassName, CellStyle.CellDivStyleStr2));

					CellDivStyleStr2DataHolder.Value = CellStyle.CellDivStyleStr2ClassName + "|" + CellStyle.CellDivStyleStr2;
					Cell.Store(CellDivStyleStr2DataHolder);
				}

				if (CellJSON.Length > 0)
				{
					CellJSONDataHolder.Value = CellJSON.ToString();

					Cell.Store(CellJSONDataHolder);
				}
			}

			// Fills the per-page blank cache the first time an unstyled empty cell is built.
			if (_CurrentBlankCellHTML == null && Cell == null && CellStyleLookup == 0)
			{
				_CurrentBlankCellHTML = CellHTML2.ToString();
			}

			return CellHTML2.ToString();
		}

		/// <summary>
		/// An error adds one hidden tooltip and a non-empty tooltip text adds another, so a cell
		/// with both gets two, placed at the cell's row and column. Only errors are counted.
		/// CellStyle is null on the cached path, where the class is already in the markup.
		/// </summary>
		private void RenderCellToolTips(AthenaCell Cell, AthenaWebRenderStylesheetCell CellStyle)
		{
			if ((Cell.ErrorType != ErrorType.None))
			{
				_renderedCellErrorCount++;

				if (CellStyle != null)
				{
					CellStyle.CellClassNameAppend("tipCell");
				}

				OutPositionedEls.Append(Cell.Row, Cell.Column,
					HTMLer.textboxWrapper(TextboxTypes.HiddenTooltip, null, Cell.ErrorMessage, 200, 200, 180, 50, 1, OutStyleSheet), TextboxTypes.HiddenTooltip);
			}

			if ((Cell.ToolTip.Length > 0))
			{
				if (CellStyle != null)
				{
					CellStyle.CellClassNameAppend("tipCell");
				}

				OutPositionedEls.Append(Cell.Row, Cell.Column,
					HTMLer.textboxWrapper(TextboxTypes.HiddenTooltip, null, Cell.ToolTip, 200, 200, 220, 100, 1, OutStyleSheet), TextboxTypes.HiddenTooltip);
			}
		}

		/// <summary>
		/// Builds the outline div for page (r, c), sized by the gap between neighbouring page
		/// breaks and offset from the print start row, and inserts it at the front of OutHTML.
		/// Interactive renders add corner labels: top-left uses the first break index plus one for
		/// both column and row, while the right and bottom labels use the next break index as it
		/// stands. The page number is always shown, and interactive renders add a hint text from
		/// the resources.
		/// </summary>
		private void RenderPageBorder(int r, int c)
		{
			StringBuilder htmlToInsert = new StringBuilder();
			htmlToInsert.Append(HTMLer.DivTag(1,
				HTMLer.newAttributeArray("id=" +
					"pgR" + r + "C" + c +
					",class=pageT" +
					",style=width:" + (RenderHelper.Page.PageColumnBreakPixel(c + 1) - RenderHelper.Page.PageColumnBreakPixel(c)) + "px" +
					";height:" + (RenderHelper.Page.PageRowBreakPixel(r + 1) - RenderHelper.Page.PageRowBreakPixel(r)) + "px" +
					";margin:" + (RenderHelper.Page.PageRowBreakPixel(r) - RenderHelper.Page.PageRowBreakPixel(_IsPrintStartAtPageRow)) + "px 0 0 " + RenderHelper.Page.PageColumnBreakPixel(c) + "px" +
					";"
				)));
			if (!_IsPrint)
			{
				htmlToInsert.Append(HTMLer.SpanTag(false));
				htmlToInsert.Append(ExcelFunctions.ResolveColumnName(RenderHelper.Page.PageColumnBreak(c) + 1) + (RenderHelper.Page.PageRowBreak(r) + 1));
				htmlToInsert.Append(HTMLer.SpanTag(true));
				htmlToInsert.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=tr")));
				htmlToInsert.Append(ExcelFunctions.ResolveColumnName(RenderHelper.Page.PageColumnBreak(c + 1)) + (RenderHelper.Page.PageRowBreak(r) + 1) + "&nbsp;");
				htmlToInsert.Append(HTMLer.SpanTag(true));
				htmlToInsert.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=br")));
				htmlToInsert.Append(ExcelFunctions.ResolveColumnName(RenderHelper.Page.PageColumnBreak(c + 1)) + (RenderHelper.Page.PageRowBreak(r + 1)) + "&nbsp;");
				htmlToInsert.Append(HTMLer.SpanTag(true));
				htmlToInsert.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("class=bl")));
				htmlToInsert.Append(ExcelFunctions.ResolveColumnName(RenderHelper.Page.PageColumnBreak(c) + 1) + (RenderHelper.Page.PageRowBreak(r + 1)));
				htmlToInsert.Append(HTMLer.SpanTag(true));
			}
			htmlToInsert.Append(HTMLer.ParagraphTag(false));
			htmlToInsert.Append("Page " + RenderHelper.Page.calcPageNumber(r, c));
			if (!_IsPrint)
			{
				htmlToInsert.Append(HTMLer.LineBreak());
				htmlToInsert.Append(HTMLer.SpanTag(false));
				htmlToInsert.Append(AthenaWebRenderHelper.ResourceManager.GetString("PauseScrollingToLoadPage"));
				htmlToInsert.Append(HTMLer.SpanTag(true));
			}
			htmlToInsert.Append(HTMLer.ParagraphTag(true));
			htmlToInsert.Append(HTMLer.DivTag(true, 1));
			OutHTML.Insert(0, htmlToInsert.ToString());
		}

		/// <summary>
		/// Wraps OutHTML in a dataPanel div and then in a full document with scripts, stylesheets,
		/// a title and an onload script. It needs _CurrentWS and RenderHelper, so it runs before
		/// endCurrent.
		/// </summary>
		private void RenderBaseHTML()
		{
			ArrayList Scripts = new ArrayList();
			Scripts.Add("js/GlobalInclude.js");

			ArrayList Link = new ArrayList();
			Link.Add("css/publish_v3/Calculon.css");
			Link.Add("css/publish_v3/DataTable.css");
			Link.Add("css/publish_v3/Print.css");
			Link.Add("css/publish_v3/Structure.css");

			// With no workbook the onload script is empty. Print shows the suggestion toolbar and
			// prints unless this is a preview. Otherwise the client table is created with the node
			// id and a last argument of 1 only in Edit mode.
			string onLoadString = null;
			if (_CurrentWB == null)
			{
				onLoadString = "";
			}
			else
			{
				if (_IsPrint)
				{
					onLoadString = "new toolbar(null, 'printSuggestToolbar', null, 'printSuggest', 0, 1, false, true);" + ((!_IsPrintPreview) ? "print();" : "");
				}
				else
				{
					onLoadString = "neTable = new table('dataTable', '" + _CurrentNodeID + "', 100900, 0, " + (_CurrentWB.AthenaOptions.CalculationMode == AthenaCalculationModes.Edit ? "1" : "0") + ");";
				}
			}

			OutHTML.Insert(0, HTMLer.DivTag(HTMLer.newAttributeArray("id=dataPanel,class=dataPanel" + (RenderHelper.Page.PageOrientation == AthenaPageOrientation.Landscape ? " landscape" : "") + ((_IsPrint) ? ",style=overflow:visible;" : ""))));
			OutHTML.Append(HTMLer.DivTag(true));

			if (_IsPrint)
			{
				StringBuilder PrintToolbarBuffer = new StringBuilder();
				PrintToolbarBuffer.Append(HTMLer.DivTag(HTMLer.newAttributeArray("id=printSuggestToolbar,class=toolbar,style=background-color:#FFFFE1;")));
				PrintToolbarBuffer.Append(HTMLer.DivTag(HTMLer.newAttributeArray("id=printSuggestToolbarClose,class=toolbarClose,title=Show/Hide")));
				PrintToolbarBuffer.Append(HTMLer.DivTag(true));
				PrintToolbarBuffer.Append(HTMLer.ImgTag((string)null, "Images/Misc/warning.gif", AthenaWebRenderHelper.ResourceManager.GetString("SuggestedPrintSettings"), (string)null, HTMLer.newAttributeArray("style=float:right;margin:10px;")));
				PrintToolbarBuffer.Append("<strong>" + AthenaWebRenderHelper.ResourceManager.GetString("SuggestedPrintSettings") + ":</strong> " + AthenaWebRenderHelper.ResourceManager.GetString("SuggestedPrintSettingsMessage") + "<br /><br />");
				PrintToolbarBuffer.Append(HTMLer.SpanTag(false, HTMLer.newAttributeArray("style=float:right;padding:0 4px 0 0;margin:0px;")));
				PrintToolbarBuffer.Append("<a href=\"\" onclick=\"print();return false;\">Print</a>");
				// Navigation moves the start page in steps of 40. Previous is a link only when the
				// start is above 1, and it targets start − 40 clamped to 1, so start 41 and start
				// 21 both go to 1. Next is a link only while the start is more than 40 below the
				// last page number: with 100 pages, start 41 links to 81 and start 61 gets no
				// link.
				if (_IsPrintStartAt > 0)
				{
					PrintToolbarBuffer.Append(" | ");
					if (_IsPrintStartAt > 1)
					{
						PrintToolbarBuffer.Append("<a href=\"Data.aspx?Category=100900&DisplayID=" + RenderHelper.CurrentNodeID + "&IsPrint=" + _IsPrint + "&IsPrintPreview=" + _IsPrintPreview + "&IsPrintStartAt=" + ((_IsPrintStartAt - 40) > 0 ? _IsPrintStartAt - 40 : 1) + "\" onclick=\"return redirect('Data.aspx?'+ getQueryString().replace('IsPrintStartAt=" + _IsPrintStartAt + "', 'IsPrintStartAt=" + ((_IsPrintStartAt - 40) > 0 ? _IsPrintStartAt - 40 : 1) + "'));\">");
					}
					PrintToolbarBuffer.Append(AthenaWebRenderHelper.ResourceManager.GetString("Previous") + " 40 " + AthenaWebRenderHelper.ResourceManager.GetString("Pages"));
					if (_IsPrintStartAt > 1)
					{
						PrintToolbarBuffer.Append("</a>");
					}
					PrintToolbarBuffer.Append(" | ");
					if (_IsPrintStartAt < RenderHelper.Page.calcPageNumber(RenderHelper.Page.MaxPageRow, RenderHelper.Page.MaxPageCol) - 40)
					{
						PrintToolbarBuffer.Append("<a href=\"Data.aspx?Category=100900&DisplayID=" + RenderHelper.CurrentNodeID + "&IsPrint=" + _IsPrint + "&IsPrintPreview=" + _IsPrintPreview + "&IsPrintStartAt=" + (_IsPrintStartAt + 40) + "\" onclick=\"return redirect('Data.aspx?'+ getQueryString().replace('IsPrintStartAt=" + _IsPrintStartAt + "', 'IsPrintStartAt=" + (_IsPrintStartAt + 40) + "'));\">");
					}
					PrintToolbarBuffer.Append(AthenaWebRenderHelper.ResourceManager.GetString("Next") + " 40 " + AthenaWebRenderHelper.ResourceManager.GetString("Pages"));
					if (_IsPrintStartAt < RenderHelper.Page.calcPageNumber(RenderHelper.Page.MaxPageRow, RenderHelper.Page.MaxPageCol) - 40)
					{
						PrintToolbarBuffer.Append("</a>");
					}
					// Pressing Enter in the box reloads the page with the typed start page in
					// place of the current one in the query string.
					PrintToolbarBuffer.Append(" | " + AthenaWebRenderHelper.ResourceManager.GetString("StartAtPage") + ": <input type=\"text\" size=\"2\" value=\"" + _IsPrintStartAt + "\" onkeypress=\"if (event.keyCode == 13) {return redirect('Data.aspx?'+ getQueryString().replace('IsPrintStartAt=" + _IsPrintStartAt + "', 'IsPrintStartAt='+ this.value));}\" />");
				}
				PrintToolbarBuffer.Append(" | <a onclick=\"window.close();\">" + AthenaWebRenderHelper.ResourceManager.GetString("Close") + "</a>");
				PrintToolbarBuffer.Append(HTMLer.SpanTag(true));
				PrintToolbarBuffer.Append("<blockquote>" + AthenaWebRenderHelper.ResourceManager.GetString("Page") + " " + AthenaWebRenderHelper.ResourceManager.GetString("Size") + ":<strong> " + RenderHelper.Page.PageType.ToString() + "</strong><br />" + AthenaWebRenderHelper.ResourceManager.GetString("Page") + " " + AthenaWebRenderHelper.ResourceManager.GetString("Orientation") + ":<strong> " + RenderHelper.Page.PageOrientation.ToString() + "</strong></blockquote>");
				PrintToolbarBuffer.Append(HTMLer.DivTag(true));

				OutHTML.Insert(0, PrintToolbarBuffer.ToString());
			}

			OutHTML.Append(Typer.ContextMenuTemplateToHTML(HTMLer));

			// The title is the sheet name, with a print suffix when printing. Both the normal
			// stylesheet and the IE variant are passed, and the final flag is set for print.
			HTMLer.BaseHTMLWrapper(OutHTML, _CurrentWS.Name + ((_IsPrint) ? " - " + AthenaWebRenderHelper.ResourceManager.GetString("Print") : ""), Scripts, onLoadString, Link, new string[] { OutStyleSheet.ToString() }, new string[] { OutStyleSheet.ToString(true) }, ((_IsPrint) ? true : false));
		}

		/// <summary>
		/// Inserts the style block, then an IE-only conditional comment in front of it, so the
		/// conditional block comes first in the output.
		/// </summary>
		private void RenderStyles()
		{
			OutHTML.Insert(0, HTMLer.StyleTag(OutStyleSheet.ToString(false), 1, (Dictionary<string, string>)null));
			OutHTML.Insert(0, HTMLer.Comment(
				"[if IE]>" + 
					HTMLer.debugLine() +
					HTMLer.StyleTag(OutStyleSheet.ToString(true), 1, HTMLer.newAttributeArray("id=IESheet0" + 
									"")) + HTMLer.debugTab(1) + 
				"<![endif]", 1));
		}

		/// <summary>
		/// Builds the header frame around the current output by inserting at the front in reverse.
		/// The result is colWrap (shared headers, then column headers), followed by rowWrap, which
		/// holds the row headers and headBody; headBody holds everything rendered before.
		/// </summary>
		private void SheetPageRenderTableHeaders(AthenaPage Page, AthenaGroupings SheetGroupings)
		{
			OutHTML.Insert(0, HTMLer.DivTag(HTMLer.newAttributeArray("id=headBody,class=dataPanel" + ((_IsPrint) ? ",style=overflow:visible !important;height:auto !important;width:auto !important;" : ""))));
			OutHTML.Append(HTMLer.DivTag(true, 1));

			OutHTML.Insert(0, SheetPageRowHeadersToHTML(Page, SheetGroupings, false));
			OutHTML.Insert(0, HTMLer.DivTag(HTMLer.newAttributeArray("id=rowWrap" + ((SheetGroupings.MaxRowLevel > 0) ? ",class=hasGrouping" : ""))));
			OutHTML.Append(HTMLer.DivTag(true));

			// Insert col tag
			OutHTML.Insert(0, HTMLer.DivTag(true));
			OutHTML.Insert(0, SheetPageColHeadersToHTML(Page, SheetGroupings, false));
			OutHTML.Insert(0, SheetPageSharedHeadersToHTML(SheetGroupings, false));
			OutHTML.Insert(0, HTMLer.DivTag(HTMLer.newAttributeArray("id=colWrap" + ((SheetGroupings.MaxColLevel > 0) ? ",class=hasGrouping" : "") + ((!_ShowColHeaders) ? ",style=display:none;" : ""))));
		}

		/// <summary>
		/// Builds the row header table: grouping columns, a number cell for each row, and an extra
		/// row of grouping icons when groups end outside the page. isGetHeadingOnly drops the
		/// rowHead wrapper and relaxes the live-mode check.
		/// </summary>
		private string SheetPageRowHeadersToHTML(AthenaPage Page, AthenaGroupings SheetGroupings, bool isGetHeadingOnly)
		{
			StringBuilder HTML2 = new StringBuilder();
			if (!isGetHeadingOnly)
			{
				HTML2.Append(HTMLer.DivTag(1, HTMLer.newAttributeArray("id=rowHead" + ((_IsPrint) ? ",style=overflow:visible !important;" : ""))));
			}
			// Shown when row headers are on and either the live-mode option or heading-only allows
			// them, or whenever rows are grouped, the workbook is in Edit mode, or a view area
			// asks for headers. Otherwise only the wrapper div, if any, is returned.
			if ((_ShowRowHeaders && (_CurrentWS.Options.ShowRowColumnHeadersInLiveMode || isGetHeadingOnly) || (SheetGroupings.Rows.Count > 0 || _CurrentWB.AthenaOptions.CalculationMode == AthenaCalculationModes.Edit || (Page.IsViewArea && _CurrentWS.GetViewArea(Page.ViewAreaName).ShowHeaders))))
			{
				string RowGroupingControl = null;
				HTML2.Append(HTMLer.TableTag(HTMLer.newAttributeArray("id=rowHeadTable,class=dataTable headTable"), 2));

				HTML2.Append(HTMLer.TableColGroupTag(false, 2));
				// With MaxRowLevel above 0 there are MaxRowLevel + 1 grouping cols at 14px, then
				// one header col at 30 + 15 = 45px. MaxRowLevel 2 gives cols 0 to 2 as .colRG and
				// col 3 as .colRH; with no grouping only .colRH is written.
				for (int i = 0; i <= SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0); i++)
				{
					HTML2.Append(HTMLer.TableColTag(3, HTMLer.newAttributeArray("class=" + OutStyleSheet.Add(".colR" + ((i < SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0)) ? "G" : "H"), "width:" + ((i < SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0)) ? 14 : 30 + 15) + "px")))); 
				}
				HTML2.Append(HTMLer.TableColGroupTag(true, 2));

				// Do the top left icon for the column
				int HeaderCount = ((Page.IsViewArea && _CurrentWS.GetViewArea(Page.ViewAreaName).StartHeadersFromA1) ? 1 : 0);
				// When the view area starts headers from A1, the labels are shifted by its start
				// cell row: with start row 10, row index 10 is labelled (10 + 1) − 10 = 1.
				int CorrectStartCell = ((!HeaderCount.ToString().Equals("0")) ? _CurrentWS.GetViewArea(Page.ViewAreaName).StartCell.Row : 0);

				// Do the bulk of the rows
				for (int r = Page.PageRangeRow1; r <= Page.PageRangeRow2; r++)
				{
					if (_AllowGrouping)
					{
						HTML2.Append(SheetGroupings.GetRowGroupingPreHTML(r));
					}
					else if (r == Page.PageRangeRow1)
					{
						HTML2.Append(HTMLer.TableTBodyTag(false, 2));
					}
					HTML2.Append(HTMLer.TableRowTag(false,
						HTMLer.newAttributeArray(
							((_CurrentWS.IsRowDefined(r)) && (!_CurrentWS.GetRowAt(r).IsVisible) ? "height=2,class=hiddenRowCol" : "height=" + _CurrentWS.GetRowHeightAt(r).ToString())
					), 2));

					if (SheetGroupings.MaxRowLevel > 0)
					{
						for (int i = 0; i <= SheetGroupings.MaxRowLevel; i++)
						{
							// Cell i holds the level i + 1 grouping control, and the last cell in
							// the loop has none. 'Start' is removed from the attribute string, and
							// only a plain start control gets an inner span.
							if (i<SheetGroupings.MaxRowLevel)
							{
								RowGroupingControl = SheetGroupings.GetRowGroupingControlHTML(i+1,r);
							}
							else
							{
								RowGroupingControl = null;
							}

							HTML2.Append(HTMLer.TableCellTag(false, (RowGroupingControl != null) ? HTMLer.newAttributeArray(RowGroupingControl.Replace("Start","")) : null, 3));
							if (RowGroupingControl != null)
							{
								HTML2.Append(HTMLer.DivTag(false, false));
								if (RowGroupingControl == "class=grpStart")
								{
									HTML2.Append(HTMLer.SpanTag(false) + HTMLer.SpanTag(true));
								}
								HTML2.Append(HTMLer.DivTag(true, false));
							}
							HTML2.Append(HTMLer.TableCellTag(true, 3));
						}
					}
					HTML2.Append(HTMLer.TableHeadTag(false, 3));
					HTML2.Append(HTMLer.DivTag(false, false));
					HTML2.Append((r + 1) - CorrectStartCell);
					HTML2.Append(HTMLer.DivTag(true, false));
					HTML2.Append(HTMLer.TableHeadTag(true, 3));
					HTML2.Append(HTMLer.TableRowTag(true, 2));
				}
				// GroupingCheck[0] is 1 when a row group ends past the page. The entries from
				// index 1 give the id suffix for each level's icon, and a negative entry means no
				// icon.
				int[] GroupingCheck = SheetGroupings.HasGroupingEndingOutsidePage(Page, AthenaGroupingTypes.Row);
				if (GroupingCheck[0] == 1)
				{
					HTML2.Append(HTMLer.TableRowTag(false, HTMLer.newAttributeArray("height=14"), 2));
					for (int i = 0; i <= SheetGroupings.MaxRowLevel; i++)
					{
						if (i < SheetGroupings.MaxRowLevel && GroupingCheck[i + 1] >= 0)
						{
							HTML2.Append(HTMLer.TableCellTag(false, HTMLer.newAttributeArray("class=grpIcon,id=rgL" + (i + 1) + "S" + GroupingCheck[i + 1]), 3));
							HTML2.Append(HTMLer.DivTag(false, false));
							HTML2.Append(HTMLer.DivTag(true, false));
							HTML2.Append(HTMLer.TableCellTag(true, 3));
						}
						else
						{
							HTML2.Append(HTMLer.TableCellTag(false, 3));
							HTML2.Append(HTMLer.TableCellTag(true, 3));
						}
					}
					HTML2.Append(HTMLer.TableRowTag(true, 2));
				}
				HTML2.Append(HTMLer.TableTBodyTag(true, 2));

				HTML2.Append(HTMLer.TableTFootTag(false, 2));
				HTML2.Append(HTMLer.TableTFootTag(true, 2));

				HTML2.Append(HTMLer.TableTag(true, 2));
			}
			if (!isGetHeadingOnly)
			{
				HTML2.Append(HTMLer.DivTag(true, 1));
			}
			return HTML2.ToString();
		}

		/// <summary>
		/// Builds the column header table in the same shape as the row headers, turned on its side:
		/// a col per column plus a 15px spacer col, grouping rows when column grouping exists, then
		/// the letter row.
		/// </summary>
		private string SheetPageColHeadersToHTML(AthenaPage Page, AthenaGroupings SheetGroupings, bool isGetHeadingOnly)
		{
			StringBuilder HTML2 = new StringBuilder();
			int[] GroupingCheck = SheetGroupings.HasGroupingEndingOutsidePage(Page, AthenaGroupingTypes.Column);
			if (!isGetHeadingOnly)
			{
				HTML2.Append(HTMLer.DivTag(1, HTMLer.newAttributeArray("id=colHead")));
			}
			// Same visibility rule as the row headers, using column groups instead of row groups.
			if ((_ShowColHeaders && (_CurrentWS.Options.ShowRowColumnHeadersInLiveMode || isGetHeadingOnly) || (SheetGroupings.Cols.Count > 0 || _CurrentWB.AthenaOptions.CalculationMode == AthenaCalculationModes.Edit || (Page.IsViewArea && _CurrentWS.GetViewArea(Page.ViewAreaName).ShowHeaders))))
			{
				string ColGroupingControl = null;
				HTML2.Append(HTMLer.TableTag(HTMLer.newAttributeArray("id=colHeadTable,class=dataTable headTable"), 2));

				// Do the top first Column
				for (int c = Page.PageRangeCol1; c <= Page.PageRangeCol2; c++)
				{
					if (_AllowGrouping)
					{
						HTML2.Append(
							SheetGroupings.GetColumnGroupingPreHTML(c)
							);
					}
					else if (c == Page.PageRangeCol1)
					{
						HTML2.Append(
							HTMLer.TableColGroupTag(false, 2)
						);
					}

					HTML2.Append(HTMLer.TableColTag(3,
							HTMLer.newAttributeArray(
								"style=width:" + ((_CurrentWS.IsColumnDefined(c) && !_CurrentWS.GetColumnAt(c).IsVisible) ? "1px" : _CurrentWS.GetColumnWidthAt(c).ToString() + "px") + ";" +
								((_CurrentWS.IsColumnDefined(c) && !_CurrentWS.GetColumnAt(c).IsVisible) ? ",class=hiddenRowCol" : ""))));
				}

				// The spacer col lines up with the grouping icon and empty cells at the end of
				// each header row.
				HTML2.Append(HTMLer.TableColGroupTag(true, 2)
							// Write out the spacer for the row groupings
							+ HTMLer.TableColGroupTag(false, 2) + HTMLer.TableColTag(3, HTMLer.newAttributeArray("class=" + OutStyleSheet.Add(".colE", "width:" + 15 + "px"))) + HTMLer.TableColGroupTag(true, 2)
							);

				// Do the top left icon for the row
				HTML2.Append(HTMLer.TableTHeadTag(false, 2));

				if (SheetGroupings.MaxColLevel > 0)
				{
					for (int i = 0; i <= SheetGroupings.MaxColLevel; i++)
					{
						
						// Each grouping row uses the grouping header height.
						HTML2.Append(HTMLer.TableRowTag(false, HTMLer.newAttributeArray("height=" + ((i<SheetGroupings.MaxColLevel + 1) ? _GroupingHeaderSize : _HeaderCellHeight)), 2));

						for (int c = Page.PageRangeCol1; c <= Page.PageRangeCol2; c++)
						{
							if (i < SheetGroupings.MaxColLevel) {
								ColGroupingControl = SheetGroupings.GetColumnGroupingControlHTML(i + 1, c);
							}
							else
							{
								ColGroupingControl = null;
							}

							HTML2.Append(HTMLer.TableCellTag(false, (ColGroupingControl != null) ? HTMLer.newAttributeArray(ColGroupingControl.Replace("Start", "")) : null, 3));
							if (ColGroupingControl !=null) {
								HTML2.Append(HTMLer.DivTag(false, false));
								if (ColGroupingControl == "class=grpStart")
								{
									HTML2.Append(HTMLer.SpanTag(false) + HTMLer.SpanTag(true));
								}
								HTML2.Append(HTMLer.DivTag(true, false));
							}
							HTML2.Append(HTMLer.TableCellTag(true, 3));
						}
						// The trailing cell under the spacer shows an icon for a level whose group
						// runs past the page, and stays empty otherwise.
						if (GroupingCheck[0] == 1) {
							if (i < SheetGroupings.MaxColLevel && GroupingCheck[i + 1] >= 0)
							{
								HTML2.Append(HTMLer.TableCellTag(false, HTMLer.newAttributeArray("class=grpIcon,id=cgL" + (i + 1) + "S" + GroupingCheck[i+1]), 3));
								HTML2.Append(HTMLer.DivTag(false, false));
								HTML2.Append(HTMLer.DivTag(true, false));
								HTML2.Append(HTMLer.TableCellTag(true, 3));
							}
							else
							{
								HTML2.Append(HTMLer.TableCellTag(false, 3));
								HTML2.Append(HTMLer.TableCellTag(true, 3));
							}
						}
						else {
							HTML2.Append(HTMLer.TableCellTag(false, 3));
							HTML2.Append(HTMLer.TableCellTag(true, 3));
						}
						HTML2.Append(HTMLer.TableRowTag(true, 2));
					}
				}

				// Do the spacer at the top left
				int HeaderCount = ((Page.IsViewArea && _CurrentWS.GetViewArea(Page.ViewAreaName).StartHeadersFromA1) ? 1 : 0);
				// When the view area starts headers from A1, letters are shifted by its start cell
				// column, the same way the row numbers are.
				int CorrectStartCell = ((!HeaderCount.ToString().Equals("0")) ? _CurrentWS.GetViewArea(Page.ViewAreaName).StartCell.Column : 0);

				HTML2.Append(HTMLer.TableRowTag(false, HTMLer.newAttributeArray("height=" + _HeaderCellHeight.ToString()),  2));
				for (int r = Page.PageRangeCol1; r <= Page.PageRangeCol2; r++)
				{
					HTML2.Append(HTMLer.TableHeadTag(false, 3));
					HTML2.Append(HTMLer.DivTag(false, false));
					// The loop variable walks columns, and each label is the resolved name of the
					// shifted 1-based index.
					HTML2.Append(ExcelFunctions.ResolveColumnName((r + 1) - CorrectStartCell));
					HTML2.Append(HTMLer.DivTag(true, false));
					HTML2.Append(HTMLer.TableHeadTag(true, 3));
				}
				// An empty cell sits under the spacer col.
				HTML2.Append(HTMLer.TableCellTag(false, 3));
				HTML2.Append(HTMLer.TableCellTag(true, 3));

				HTML2.Append(HTMLer.TableRowTag(true, 2));
				HTML2.Append(HTMLer.TableTHeadTag(true, 2));

				HTML2.Append(HTMLer.TableTFootTag(false, 2));
				HTML2.Append(HTMLer.TableTFootTag(true, 2));

				HTML2.Append(HTMLer.TableTag(true, 2));
			}
			if (!isGetHeadingOnly)
			{
				HTML2.Append(HTMLer.DivTag(true, 1));
			}

			return HTML2.ToString();
		}

		/// <summary>
		/// Builds the corner table where the row and column headers meet. It is shown in Edit mode,
		/// or when both the row side and the column side have content (headers or groups).
		/// </summary>
		private string SheetPageSharedHeadersToHTML(AthenaGroupings SheetGroupings, bool isGetHeadingOnly)
		{
			StringBuilder HTML2 = new StringBuilder();
			if (!isGetHeadingOnly)
			{
				HTML2.Append(HTMLer.DivTag(1, HTMLer.newAttributeArray("id=sharedHead")));
			}
			if (_CurrentWB.AthenaOptions.CalculationMode == AthenaCalculationModes.Edit || ((_ShowRowHeaders && (_CurrentWS.Options.ShowRowColumnHeadersInLiveMode || isGetHeadingOnly) || SheetGroupings.Rows.Count > 0) && (_ShowColHeaders && (_CurrentWS.Options.ShowRowColumnHeadersInLiveMode || isGetHeadingOnly) || SheetGroupings.Cols.Count > 0)))
			{
				HTML2.Append(HTMLer.TableTag(HTMLer.newAttributeArray("id=sharedHeadTable,class=dataTable headTable"), 2));

				HTML2.Append(HTMLer.TableColGroupTag(false, 2));
				for (int i = 0; i <= SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0); i++)
				{
					HTML2.Append(HTMLer.TableColTag(3, HTMLer.newAttributeArray("class=" + OutStyleSheet.Add(".colR" + ((i < SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0)) ? "G" : "H"), "width:" + ((i < SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0)) ? 14 : 30 + 15) + "px"))));
				}
				HTML2.Append(HTMLer.TableColGroupTag(true, 2));

				// Do the top left icon for the row
				HTML2.Append(HTMLer.TableTHeadTag(false, 2));

				// The grid has NC + 1 rows and NR + 1 columns, where NC is MaxColLevel plus one if
				// there is any column grouping, and NR is the same for rows. The bottom-right cell
				// is th1; the rest of the bottom row are overallRow cells numbered c + 1, the rest
				// of the right column are overallCol cells numbered i + 1, and the other cells are
				// empty. Example: MaxRowLevel 2 and MaxColLevel 0 give one row with overallRow 1,
				// 2, 3 and then th1.
				for (int i = 0; i <= SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0); i++)
				{
					// Grouping rows use the grouping header height and the last row uses the
					// header cell height.
					HTML2.Append(HTMLer.TableRowTag(false, HTMLer.newAttributeArray("height=" + ((i < SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0)) ? _GroupingHeaderSize : _HeaderCellHeight)), 2));

					for (int c = 0; c <= SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0); c++)
					{
						if (i == SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0) && c == SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0))
						{
							HTML2.Append(HTMLer.TableHeadTag(HTMLer.newAttributeArray("id=th1"), 3));
						}
						else if (i == SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0) || c == SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0))
						{
							HTML2.Append(HTMLer.TableHeadTag(HTMLer.newAttributeArray("class=" + ((i == SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0)) ? "overallRow" : "overallCol")), 3));
							HTML2.Append(HTMLer.DivTag(false, false));
						}
						else
						{
							HTML2.Append(HTMLer.TableCellTag(false, 3));
						}

						if (i == SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0) && c < SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0))
						{
							HTML2.Append((c + 1));
						}
						else if (c == SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0) && i < SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0))
						{
							HTML2.Append((i + 1));
						}

						if (i == SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0) && c == SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0))
						{
							HTML2.Append(HTMLer.TableHeadTag(true, 3));
						}
						else if (i == SheetGroupings.MaxColLevel + ((SheetGroupings.MaxColLevel > 0) ? 1 : 0) || c == SheetGroupings.MaxRowLevel + ((SheetGroupings.MaxRowLevel > 0) ? 1 : 0))
						{
							HTML2.Append(HTMLer.DivTag(true, false));
							HTML2.Append(HTMLer.TableHeadTag(true, 3));
						}
						else
						{
							HTML2.Append(HTMLer.TableCellTag(true, 3));
						}
					}
					HTML2.Append(HTMLer.TableRowTag(true, 2));
				}

				HTML2.Append(HTMLer.TableTHeadTag(true, 2));

				HTML2.Append(HTMLer.TableTFootTag(false, 2));
				HTML2.Append(HTMLer.TableTFootTag(true, 2));

				HTML2.Append(HTMLer.TableTag(true, 2));
			}
			if (!isGetHeadingOnly)
			{
				HTML2.Append(HTMLer.DivTag(true, 1));
			}
			return HTML2.ToString();
		}

		#endregion
	}
	#endregion
}
