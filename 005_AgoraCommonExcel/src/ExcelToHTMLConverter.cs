/*
 * Turns worksheets loaded with GemBox ExcelLite, from XLS files or comma, semicolon or tab
 * separated text, into HTML table markup. The details methods list each sheet not matched by an
 * ignore filter, with its last used row and column and its named ranges. BuildPages and BuildPage
 * cut a sheet's area into row and column page bounds held in ExcelToHTMLPages. Convert renders one
 * row page by one column page as a style block followed by a table. SetExcelLicenseKey must run
 * first, because the loading and details methods check a static flag shared by all callers. Most
 * methods return caught exceptions as AgoraResult failures.
 */
using System;
using System.IO;
using System.Drawing;
using System.Collections;
using System.Text;
using GemBox.ExcelLite;
using Agora.Common.Base;
using Agora.Common.HTML;
using Agora.Common.Excel;
using Agora.Common.ExcelNumberFormat;

namespace Agora.Common.Excel
{
	/// <summary>
	/// Converts an Excel spreadsheet to one or more HTML pages
	/// </summary>
	public class ExcelToHTMLConverter
	{
		/// <summary>
		/// Header cell fill colour, used in the generated th rule and in the inline classes for
		/// narrow row and column headers.
		/// </summary>
		private static Color HeaderBackgroundColor = Color.FromArgb(236,233,216);		
		/// <summary>
		/// Light grey used for every 1px default gridline, and for edges where no explicit Excel
		/// border or solid fill supplies a colour.
		/// </summary>
		private static Color BorderDefault = Color.FromArgb(211,211,211);
		/// <summary>
		/// Right and bottom edge colour of header cells; the literal #ACA899 in BuildStyles is this
		/// same colour written in hex.
		/// </summary>
		private static Color HeaderBorderRightAndBottom = Color.FromArgb(172,168,153);
		private static Color HeaderBorderTopAndLeft = Color.FromArgb(255,255,255);
		
		const int RowHeaderWidth = 45;	// The width of the row header column (the first column on the left
										// that is really A, B, C and not 1, 2, 3)
		const int ColumnHeaderHeight = 17;	// The height of the column header row (the first row on top that 
											// is really A, B, C and not 1, 2, 3)

		const double SizeConversion = 36.5;	// Magic conversion because Excel and the .Width property (on columns/rows)
											// are different sizes. 

		/// <summary>
		/// Once the <see cref="SetExcelLicenseKey"/> has been called, this is set to true
		/// </summary>
		private static bool _licenseSet = false;	// Once the license is set, we won't need to set it again

		/// <summary>
		/// Once you have called <see cref="SetExcelLicenseKey"/> you can use the methods in this class without a key
		/// </summary>
		/// <param name="key"></param>
		public static void SetExcelLicenseKey(string key)
		{
			// The flag is static, so one call enables the class for every later caller in the
			// process.
			_licenseSet = true;
			ExcelLite.SetLicense(key);
		}

		/// <summary>
		/// Checks whether the license has been set and throws an exception if it hasn't
		/// </summary>
		private static void CheckLicense()
		{
			// Only the process-wide flag is checked, never the key itself. The file-loading and
			// sheet-details entry points call this; BuildPages taking an ExcelFile, both BuildPage
			// overloads and Convert do not.
			if (!_licenseSet)
				throw new Exception("Excel Lite License Key Has Not Been Set");
		}

		/// <summary>
		/// Before you can build an array of <see cref="ExcelToHTMLSheetInfo"/> for a CVS file, you need
		/// to first determine if it's a valid CVS file and what type of delimiter it is.
		/// </summary>
		/// <param name="filename"></param>
		/// <param name="delimiter"></param>
		public static AgoraResult IsValidCVSFile(string filename, ExcelToHTMLCVSDelimiters delimiter)
		{
			// CheckLicense runs inside the try, so a missing license comes back as a failed
			// AgoraResult instead of an exception. Validity is judged only by whether LoadCsv
			// throws, and the loaded workbook is discarded.
			try
			{
				CheckLicense();
				if (!System.IO.File.Exists(filename))
					return AgoraResult.FromMessage("File '" + filename + "' does not exist");

				ExcelFile eFile = new ExcelFile();
				// A delimiter value outside these three cases loads nothing, and the method still
				// returns Successful.
				switch (delimiter)
				{
					case ExcelToHTMLCVSDelimiters.CommaDelimited:
						eFile.LoadCsv(filename, CsvType.CommaDelimited);
						break;
					case ExcelToHTMLCVSDelimiters.SemiColonDelimited:
						eFile.LoadCsv(filename, CsvType.SemicolonDelimited);
						break;
					case ExcelToHTMLCVSDelimiters.TabDelimited:
						eFile.LoadCsv(filename, CsvType.TabDelimited);
						break;
				}
				eFile = null;

				return AgoraResult.Successful;
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		public static AgoraResult IsValidExcelFile(string filename)
		{
			// There is no try block here, so a missing license or a LoadXls failure reaches the
			// caller as an exception; only a missing file is reported through AgoraResult.
			CheckLicense();
			if (!System.IO.File.Exists(filename))
				return AgoraResult.FromMessage("File '" + filename + "' does not exist");

			ExcelFile eFile = new ExcelFile();
			eFile.LoadXls(filename);
			eFile = null;

			return AgoraResult.Successful;
		}

		/// <summary>
		/// Iterates through every worksheet in the Excel spreadsheet and identifies a collection of 
		/// <see cref="ExcelToHTMLSheetInfo"/>.  Unlike <see cref="BuildPages(string,Agora.Common.Excel.ExcelToHTMLOptions)"/>, this method does not create the pages
		/// itself but returns an array that the caller can make modifications to before pages are actually
		/// built.
		/// </summary>
		/// <param name="filename">The full path to the Excel spreadsheet</param>
		/// <param name="options"><see cref="ExcelToHTMLOptions"/> which control how the pages are built</param>
		/// <returns>An <see cref="AgoraResult"/> which will contain an <see cref="ArrayList"/> of <see cref="ExcelToHTMLSheetInfo"/></returns>
		public static AgoraResult GetExcelSheetDetails(string filename, ExcelToHTMLOptions options)
		{
			try
			{
				CheckLicense();
				ExcelFile eFile = new ExcelFile();
				// Any exception from LoadXls is caught and dropped, so sheet details are still
				// built from whatever eFile holds afterwards. This load uses
				// XlsOptions.PreserveAll, while BuildPages(string, options) uses XlsOptions.None.
				try
				{
					eFile.LoadXls(filename, XlsOptions.PreserveAll);
				}
				catch(Exception)
				{
				}
				return InternalGetSheetDetails(eFile, options);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}


		public static AgoraResult GetCVSSheetDetails(string filename, ExcelToHTMLCVSDelimiters delimiter, ExcelToHTMLOptions options)
		{
			try
			{
				CheckLicense();
				ExcelFile eFile = new ExcelFile();
				// Same delimiter mapping as IsValidCVSFile; an unlisted value leaves eFile
				// unloaded before the details are read.
				switch (delimiter)
				{
					case ExcelToHTMLCVSDelimiters.CommaDelimited:
						eFile.LoadCsv(filename, CsvType.CommaDelimited);
						break;
					case ExcelToHTMLCVSDelimiters.SemiColonDelimited:
						eFile.LoadCsv(filename, CsvType.SemicolonDelimited);
						break;
					case ExcelToHTMLCVSDelimiters.TabDelimited:
						eFile.LoadCsv(filename, CsvType.TabDelimited);
						break;
				}
				return InternalGetSheetDetails(eFile, options);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		public static AgoraResult GetSheetDetails(ExcelFile eFile, ExcelToHTMLOptions options)
		{
			try
			{
				CheckLicense();
				// Lets a caller reuse a workbook it has already loaded; the license is still
				// checked.
				return InternalGetSheetDetails(eFile, options);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		private static AgoraResult InternalGetSheetDetails(ExcelFile eFile, ExcelToHTMLOptions options)
		{
			GemBox.ExcelLite.ExcelWorksheet sheet;
			ArrayList sheets = new ArrayList();
			ExcelToHTMLSheetInfo sheetDetails = null;
			int lastRow, lastCol;
			bool enabled = false;
			bool enabledNamedRange = false;

			try
			{
				// Each worksheet whose name does not start with a SheetIgnoreFilter prefix yields
				// one ExcelToHTMLSheetInfo, in workbook order. Ignored sheets leave no entry, so
				// list positions need not match worksheet indices.
				for(int i=0; i<eFile.Worksheets.Count; i++)
				{
					enabled = false;
					enabled = !IgnoreThis(eFile.Worksheets[i].Name, options.SheetIgnoreFilter);
					if (enabled)
					{
						sheet = eFile.Worksheets[i];
						lastRow = ExcelToHTMLConverter.FindLastUsedRow(sheet);
						lastCol = ExcelToHTMLConverter.FindLastUsedColumn(sheet);

						sheetDetails = new ExcelToHTMLSheetInfo(sheet.Name, lastRow, lastCol);
						// Named ranges pass through NamedRangeIgnoreFilter the same way and are
						// stored with their first and last row and column indices.
						for(int x=0; x<sheet.NamedRanges.Count; x++)
						{
							enabledNamedRange = false;
							enabledNamedRange = !IgnoreThis(sheet.NamedRanges[x].Name, options.NamedRangeIgnoreFilter);
							if (enabledNamedRange)
								sheetDetails.NamedRangeAdd(new ExcelToHTMLNamedRange(sheet.NamedRanges[x].Name, 
									sheet.NamedRanges[x].Range.FirstRowIndex, sheet.NamedRanges[x].Range.FirstColumnIndex,
									sheet.NamedRanges[x].Range.LastRowIndex, sheet.NamedRanges[x].Range.LastColumnIndex));
						}
						sheets.Add(sheetDetails);
					}
				}
				// The ArrayList becomes the AgoraResult object; it is empty when every sheet is
				// filtered out.
				return AgoraResult.FromObject(sheets);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		/// <summary>
		/// Matches by prefix, ignoring case, against a '|'-separated list. For the filter
		/// "Temp|Old", the names "Temporary" and "OLDdata" are ignored and "Summary" is not. A
		/// blank or all-whitespace filter ignores nothing, and a null filter throws
		/// NullReferenceException at Trim.
		/// </summary>
		public static bool IgnoreThis(string name, string filter)
		{
			if (filter.Trim() == "")
				return false;

			filter = filter.ToLower();
			string[] elements = filter.Split('|');
			for(int x=0; x<elements.Length; x++)
			{
				if (elements[x].Trim() != "")
				{
					// Entries are trimmed only for the emptiness test, not for matching, so " old"
					// matches only names that start with a space. Empty entries, such as the one
					// in "a||b", are skipped.
					if (name.ToLower().StartsWith(elements[x]))
						return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Gets the last row in the worksheet that contains any data
		/// </summary>
		/// <param name="sheet">The worksheet that should be searched</param>
		/// <returns>0 based row index</returns>
		public static int FindLastUsedRow(ExcelWorksheet sheet)
		{
			// Takes the size of the row collection minus one as the last index, which gives -1 for
			// a sheet with no rows.
			return (sheet.Rows.Count - 1);
		}

		/// <summary>
		/// Gets the last column that has data in the worksheet
		/// </summary>
		/// <param name="sheet">The worksheet that should be searched</param>
		/// <returns>0 based column index</returns>
		public static int FindLastUsedColumn(ExcelWorksheet sheet)
		{
			// The row with the most allocated cells sets the result: rows with 3 and 5 allocated
			// cells give 4. The count is used as if cells began at column 0, and a sheet with no
			// rows gives -1.
			int rightMost = 0;
			foreach (ExcelRow row in sheet.Rows)
			{
				if (row.AllocatedCells.Count > rightMost)
					rightMost = row.AllocatedCells.Count;
			}
			return rightMost - 1;
		}

		/// <summary>
		/// Loads the Excel spreadsheet and builds the pages for each sheet that is enabled in the
		/// <see cref="ExcelToHTMLOptions"/>.  The method returns an <see cref="AgoraResult"/> whose
		/// object is set to an array of <see cref="ExcelToHTMLPages"/> 
		/// </summary>
		/// <param name="filename">The full path to the Excel Spreadsheet (ie. C:\test.xls)</param>
		/// <param name="options">The <see cref="ExcelToHTMLOptions"/> which control how the pages are built</param>
		/// <returns>
		/// An <see cref="AgoraResult"/> which will contain an <see cref="ArrayList"/> of <see cref="ExcelToHTMLPages"/>
		/// </returns>
		public static AgoraResult BuildPages(string filename, ExcelToHTMLOptions options)
		{
			try
			{
				CheckLicense();
				ExcelFile eFile = new ExcelFile();
				// Load errors, like license errors, are returned as a failed result rather than
				// thrown.
				eFile.LoadXls(filename, XlsOptions.None);
				return InternalBuildPages(eFile, options);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		public static AgoraResult BuildPages(string filename, ExcelToHTMLCVSDelimiters csvDelimiter, ExcelToHTMLOptions options)
		{
			try
			{
				CheckLicense();
				ExcelFile eFile = new ExcelFile();
				// Same three-way delimiter mapping as the other CSV loaders.
				switch (csvDelimiter)
				{
					case ExcelToHTMLCVSDelimiters.CommaDelimited:
						eFile.LoadCsv(filename, CsvType.CommaDelimited);
						break;
					case ExcelToHTMLCVSDelimiters.SemiColonDelimited:
						eFile.LoadCsv(filename, CsvType.SemicolonDelimited);
						break;
					case ExcelToHTMLCVSDelimiters.TabDelimited:
						eFile.LoadCsv(filename, CsvType.TabDelimited);
						break;
				}
				return InternalBuildPages(eFile, options);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		/// <summary>
		/// No license check and no try here; InternalBuildPages catches its own exceptions.
		/// </summary>
		public static AgoraResult BuildPages(ExcelFile eFile, ExcelToHTMLOptions options)
		{
			return InternalBuildPages(eFile, options);
		}

		private static AgoraResult InternalBuildPages(ExcelFile eFile, ExcelToHTMLOptions options)
		{
			try
			{
				AgoraResult result = null; 
				ArrayList sheets = new ArrayList();
				ExcelToHTMLPages pages = null;
				for(int i=0; i<eFile.Worksheets.Count; i++)
				{
					// Sheets are selected by options.IsSheetEnabled, not by the SheetIgnoreFilter
					// used in the details methods. Each ExcelToHTMLPages starts with the sheet's
					// last used row and column, which BuildPage reads as its default end bounds.
					if (options.IsSheetEnabled(eFile.Worksheets[i].Name))
					{
						pages = new ExcelToHTMLPages(eFile.Worksheets[i].Name, 
							FindLastUsedRow(eFile.Worksheets[i]), FindLastUsedColumn(eFile.Worksheets[i]));
						result = ExcelToHTMLConverter.BuildPage(eFile.Worksheets[i], pages, options);
						// A sheet whose BuildPage fails is left out without any message, so the
						// list can be shorter than the number of enabled sheets.
						if (result.Success)
							sheets.Add(pages);
					}
				}
				return AgoraResult.FromObject(sheets);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		/// <summary>
		/// Names are compared exactly and with case, the first matching range wins, and its first
		/// and last row and column indices become the page area.
		/// </summary>
		public static AgoraResult BuildPage(ExcelWorksheet sheet, string namedRange, ExcelToHTMLPages pages, ExcelToHTMLOptions options)
		{
			for(int i=0; i<sheet.NamedRanges.Count; i++)
			{
				if (sheet.NamedRanges[i].Name == namedRange)
				{
					return InternalBuildPage(sheet, pages, options, sheet.NamedRanges[i].Range.FirstRowIndex, sheet.NamedRanges[i].Range.LastRowIndex,
						sheet.NamedRanges[i].Range.FirstColumnIndex, sheet.NamedRanges[i].Range.LastColumnIndex);
				}
			}

			return AgoraResult.FromMessage("Could not find named range '" + namedRange + "' in sheet '" + sheet.Name + "'");
		}

		public static AgoraResult BuildPage(ExcelWorksheet sheet, ExcelToHTMLPages pages, ExcelToHTMLOptions options)
		{
			// Without print regions, the area runs from row 0 and column 0 to the last used row
			// and column recorded in pages, for example rows 0..120 by columns 0..7.
			int startRow = 0;
			int endRow = pages.LastRowUsed;
			int startCol = 0;
			int endCol = pages.LastColumnUsed;
			if (options.UsePrintRegions)
			{
				for(int i=0; i<sheet.NamedRanges.Count; i++)
				{
					if (sheet.NamedRanges[i].Name[0] == '\u0006')
					{
						CellRange range = sheet.NamedRanges[i].Range;
						startRow = range.FirstRowIndex;
						endRow = range.LastRowIndex;
						startCol = range.FirstColumnIndex;
						endCol = range.LastColumnIndex;
						break;
					}
				}
			}

			return InternalBuildPage(sheet, pages, options, startRow, endRow, startCol, endCol);
		}

		private static AgoraResult InternalBuildPage(ExcelWorksheet sheet, ExcelToHTMLPages pages, ExcelToHTMLOptions options, 
			int startRow, int endRow, int startColumn, int endColumn)
		{
			try
			{
				// There are three modes. With paging off, one row page and one column page cover
				// the whole area. When Excel breaks are ignored or the sheet has none, the area is
				// cut every RowsUntilPageBreak rows and every ColumnsUntilPageBreak columns.
				// Otherwise the sheet's own horizontal and vertical breaks split the area first,
				// and each piece is then cut by the same size limits.
				if (options.EnablePaging == false)
				{
					// Everything goes on one page
					pages.AddRowPage(new ExcelToHTMLPageBounds(startRow, endRow));
					pages.AddColumnPage(new ExcelToHTMLPageBounds(startColumn, endColumn));
				}
				else if (options.IgnoreExcelPageBreaks || (sheet.VerticalPageBreaks.Count == 0
					&& sheet.HorizontalPageBreaks.Count == 0))
				{
					// We are using our own page breaks defined by options.RowsUntilPageBreak and options.ColumnsUntilPageBreak
					if (endRow <= options.RowsUntilPageBreak)
						pages.AddRowPage(new ExcelToHTMLPageBounds(startRow, endRow));
					else
						pages.AddRowPages(FindRowPagesBetween(sheet, startRow, endRow, options.RowsUntilPageBreak));

					// The single-page test compares the end index itself with the limit, not the
					// span. With a limit of 50, columns 40..60 go to FindColumnPagesBetween, which
					// returns the single page 40..60 because the span is 20.
					if (endColumn <= options.ColumnsUntilPageBreak)
						pages.AddColumnPage(new ExcelToHTMLPageBounds(startColumn, endColumn));
					else
						pages.AddColumnPages(FindColumnPagesBetween(sheet, startColumn, endColumn, options.ColumnsUntilPageBreak));
				}
				else
				{
					// We are using Excels page breaks but know we may break them down further depending on the 
					// RowsUntilPageBreak option and the ColumnsUntilPageBreak option
					int lastIndex = startRow;
					// Each horizontal break closes a segment that began at the previous break, or
					// at startRow, so consecutive segments share the break row as end and start.
					// Breaks are taken in collection order.
					for(int i=0; i<sheet.HorizontalPageBreaks.Count; i++)
					{
						pages.AddRowPages(FindRowPagesBetween(sheet, lastIndex, sheet.HorizontalPageBreaks[i].Row, 
							options.RowsUntilPageBreak));
						lastIndex = sheet.HorizontalPageBreaks[i].Row;						
					}
					// The last segment runs from the final break to endRow and is cut by the same
					// size limit.
					pages.AddRowPages(FindRowPagesBetween(sheet, lastIndex, endRow, options.RowsUntilPageBreak));

					// Columns follow the same pattern with the vertical breaks, starting again
					// from startColumn.
					lastIndex = startColumn;
					for(int i=0; i<sheet.VerticalPageBreaks.Count; i++)
					{
						pages.AddColumnPages(FindColumnPagesBetween(sheet, lastIndex, sheet.VerticalPageBreaks[i].Column, 
							options.ColumnsUntilPageBreak));
						lastIndex = sheet.VerticalPageBreaks[i].Column;
					}
					pages.AddColumnPages(FindColumnPagesBetween(sheet, lastIndex, endColumn, options.ColumnsUntilPageBreak));
				}
				return AgoraResult.Successful;
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		/// <summary>
		/// Cuts startColumn..endColumn into pages of pageSize, and consecutive pages share their
		/// boundary index. For 0..25 with size 10, the span 25 exceeds 10, so the count is 25/10 =
		/// 2 plus 1 = 3, giving 0..10, 10..20 and 20..25, the last clamped to endColumn. A pageSize
		/// of 0 with a positive span throws DivideByZeroException.
		/// </summary>
		public static ArrayList FindColumnPagesBetween(ExcelWorksheet sheet, int startColumn, int endColumn, int pageSize)
		{
			ArrayList pages = new ArrayList();
			if ((endColumn - startColumn) <= pageSize)
			{
				pages.Add(new ExcelToHTMLPageBounds(startColumn, endColumn));
			}
			else
			{
				int workingStart = startColumn;
				int pages_count = (endColumn - workingStart) / pageSize;
				if ((endColumn - workingStart) == pageSize)
					pages_count = 1;
				else
					pages_count++;

				for(int c=0; c<pages_count; c++)
				{
					if ((workingStart + pageSize) >= endColumn)
					{
						pages.Add(new ExcelToHTMLPageBounds(workingStart, endColumn));
					}
					else
					{
						pages.Add(new ExcelToHTMLPageBounds(workingStart, workingStart + pageSize));
					}
					workingStart += pageSize;
				}
			}
			return pages;
		}

		/// <summary>
		/// Finds row pages by walking every row in sheet.Rows, not only those in startRow..endRow.
		/// For 0..25 with size 10 and rows 0..25 present, row 10 is 10 past the start, so page
		/// 0..10 is added and the start moves to 10. Row 20 adds 10..20. After the loop, the last
		/// row 25 differs from the start 20, so one more page 20..25 is added, clamped to endRow.
		/// </summary>
		public static ArrayList FindRowPagesBetween(ExcelWorksheet sheet, int startRow, int endRow, int pageSize)
		{
			ArrayList pages = new ArrayList();
			if ((endRow - startRow) <= pageSize)
			{
				pages.Add(new ExcelToHTMLPageBounds(startRow, endRow));
			}
			else
			{
				int workingStart = startRow;
				int rows_since_last_break = 0;
				int lastRow = 0;
				int pages_count = 0;
				foreach (ExcelRow row in sheet.Rows)
				{
					lastRow = row.Cells.LastRowIndex;
					// A row at least pageSize past the current start adds pages. Pages made inside
					// this loop are not clamped to endRow, so rows beyond it can add pages past
					// the area.
					if ((lastRow - workingStart - rows_since_last_break) >= pageSize)
					{
						// The number of rows to the page end exceeds the page size
						// We should create as many pages as it takes to get to the end
						pages_count = (lastRow - workingStart - rows_since_last_break) / pageSize;
						if ((lastRow - workingStart - rows_since_last_break) == pageSize)
							pages_count = 1;
						else
							pages_count++;

						for (int i=0; i<pages_count; i++)
						{
							pages.Add(new ExcelToHTMLPageBounds(workingStart, workingStart + pageSize + rows_since_last_break));
							workingStart = workingStart + pageSize + rows_since_last_break;
							rows_since_last_break = 0;
						}
					}
				}
				// The tail pass covers the rows left after the last full page and clamps its final
				// page to endRow. If the last row seen equals the current start, nothing is added.
				if (lastRow != workingStart)
				{
					pages_count = (lastRow - workingStart - rows_since_last_break) / pageSize;
					if ((lastRow - workingStart - rows_since_last_break) == pageSize)
						pages_count = 1;
					else
						pages_count++;

					for (int i=0; i<pages_count; i++)
					{
						if ((workingStart + pageSize + rows_since_last_break) >= endRow)
						{
							pages.Add(new ExcelToHTMLPageBounds(workingStart, endRow));
						}
						else
						{
							pages.Add(new ExcelToHTMLPageBounds(workingStart, workingStart + pageSize + rows_since_last_break));
						}
						workingStart = workingStart + pageSize + rows_since_last_break;
						rows_since_last_break = 0;
					}
				}
			}
			return pages;
		}

		/// <summary>
		/// Once you have the <see cref="ExcelToHTMLPages"/>, call this method to actually build the HTML table
		/// </summary>
		/// <param name="sheet">The worksheet containing the cells that should be built</param>
		/// <param name="pages">Pages page that describes the pages that should be built</param>
		/// <param name="rowPage">The row page number which will align with the vertical page built upon calling this method</param>
		/// <param name="columnPage">The columnpage number whill align with the horizontal page</param>
		/// <param name="options"><see cref="ExcelToHTMLOptions"/> which control how the pages are built</param>
		/// <returns>An <see cref="AgoraResult"/> whose extra object holds the HTML table</returns>
		public static AgoraResult Convert(ExcelWorksheet sheet, ExcelToHTMLPages pages, 
			int rowPage, int columnPage, ExcelToHTMLOptions options)
		{
			try
			{
				// Page numbers index into the bounds stored by BuildPage; any exception from the
				// lookup or from rendering is returned as a failed result.
				return InternalConvert(sheet, pages.GetRowPage(rowPage).Start, pages.GetRowPage(rowPage).End, 
					pages.GetColumnPage(columnPage).Start, pages.GetColumnPage(columnPage).End, options);
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}
		}

		/// <summary>
		/// Counts enumerated columns, starting at the one whose first index is startColumn and
		/// stopping before the first later column whose outline level is below startLevel. Levels
		/// 1, 1, 2, 1, 0 from the start column give 4. Returns 0 if startColumn is never found, and
		/// -1 on any exception.
		/// </summary>
		private static int FindColumnGroupSpan(ExcelWorksheet sheet, int startColumn, int startLevel)
		{
			try
			{
				IEnumerator columns = sheet.Columns.GetEnumerator();
				ExcelColumn column = null;
				int span = 0;
				bool blnStart = false;
				while (columns.MoveNext()) 
				{
					column = (ExcelColumn)columns.Current;
					if (blnStart == true)
					{
						if (column.OutlineLevel < startLevel)
							break;
						span++;
					}
					else if (column.Cells.FirstColumnIndex == startColumn)
					{
						blnStart = true;
						span++;
					}
				}
				return span;
			}
			catch (Exception)
			{
				return -1;
			}
		}

		/// <summary>
		/// Where the actual work of building the HTML table occurs
		/// </summary>
		/// <param name="sheet">The worksheet containing the cells that should be built</param>
		/// <param name="startRow">0 base row index identifying the row within the worksheet where the HTML Table should begin</param>
		/// <param name="endRow">0 base row index identifying the row within the worksheet where the HTML Table should end</param> 
		/// <param name="startColumn">0 base column index identifying the column within the worksheet where the HTML Table should begin</param>
		/// <param name="endColumn">0 base column index identifying the column within the worksheet where the HTML Table should end</param>
		/// <param name="options"><see cref="ExcelToHTMLOptions"/> which control how the pages are built</param>
		/// <returns>An <see cref="AgoraResult"/> whose extra object holds the HTML table</returns>
		private static AgoraResult InternalConvert(ExcelWorksheet sheet, int startRow, int endRow, 
			int startColumn, int endColumn, ExcelToHTMLOptions options)
		{
			try
			{
				// Renders rows startRow..endRow and columns startColumn..endColumn inclusive. The
				// index loops run in step with the column and row enumerators. dataRow is true
				// when the enumerator's current item is not at the current index, so defaults are
				// used; it is false when that item sits exactly at the index.
				ExcelToHTMLResult retVal = ExcelToHTMLResult.Create();
				StringBuilder builder = new StringBuilder();
				StringBuilder rowBuilder = new StringBuilder();
			
				// Maps each distinct CSS declaration string to its generated class name. AddStyle
				// fills it, and BuildStyles writes it out ahead of the table.
				Hashtable styles = new Hashtable();

				IEnumerator columns = sheet.Columns.GetEnumerator();
				IEnumerator rows = sheet.Rows.GetEnumerator();
				ExcelColumn column = null;
				ExcelRow row = null;
				// tabLevel only controls indentation, which is stripped outside DebugMode.
				int tabLevel = 0;
				int currentOutLine = 0;
				bool dataRow = true;
				// columnWidth sums the width of every col written, including the row header, and
				// later fills the TOTALWIDTH placeholder.
				int columnWidth = 0;
				int rowHeight = 0;

				if (options.DebugMode)
				{
					builder.Append("<Table CellPadding=0 CellSpacing=0 Border=0 ");
					// Placeholder for the table width, replaced at the end because the total is
					// known only after all col elements are written.
					builder.Append("<!--TOTALWIDTH-->\r\n");
					builder.Append(">\r\n");
				}
				else
				{
					builder.Append("<Table CellPadding=0 CellSpacing=0 Border=0 ");
					builder.Append("<!--TOTALWIDTH-->\r\n");
					builder.Append(">\r\n");
				}
				tabLevel++;
				builder.Append(TabMe(tabLevel) + "<cols>\r\n");
				tabLevel++;

				// Find Starting Point in the columns
				// One thing to keep in mind, the first row/column is the header row, need to code around that
				if (options.ShowRowHeaders)
				{
					// The row header column adds its fixed width to the running total.
					builder.Append(TabMe(tabLevel) + "<col width=" + RowHeaderWidth + "></col>\r\n");
					columnWidth += RowHeaderWidth;
				}

				// Advances to the first column whose first index is at or after startColumn. If
				// that index equals startColumn, the loop starts on a real column; otherwise it
				// starts on a gap.
				while (columns.MoveNext()) 
				{
					column = (ExcelColumn)columns.Current;
					if (column.Cells.FirstColumnIndex == startColumn) 
					{
						dataRow = false;
						break;
					}
					else if (column.Cells.FirstColumnIndex > startColumn)
					{
						dataRow = true;
						break;
					}
				}

				for(int column_index = startColumn; column_index <= endColumn; column_index++)
				{
					if (dataRow)
					{
						// Close off any colgroups in effect
						if (currentOutLine > 0)
						{
							for(int group=0; group<currentOutLine; group++)
							{
								tabLevel--;
								builder.Append(TabMe(tabLevel) + "</colgroup>\r\n");
							}
						}
						currentOutLine = 0;

						// A gap column uses the sheet default width scaled by SizeConversion and
						// closes every open colgroup, because the outline level drops back to 0.
						builder.Append(TabMe(tabLevel) + "<col width=" + ((int)(sheet.DefaultColumnWidth / SizeConversion)) + "></col>\r\n");
						columnWidth += ((int)(sheet.DefaultColumnWidth / SizeConversion));
						if (column != null)
						{
							// Once the pending column's index is the next one, the following
							// iteration switches to that real column.
							if (column.Cells.LastColumnIndex == (column_index+1))
							{
								dataRow = false;
							}
						}
					}
					else
					{
						// Close off any colgroups that must be closed off
						if (column.OutlineLevel < currentOutLine)
						{
							// Dropping to a lower outline level closes one colgroup per level
							// dropped; going from 3 to 1 closes two.
							for(int group=column.OutlineLevel; group<currentOutLine; group++)
							{
								tabLevel--;
								builder.Append(TabMe(tabLevel) + "</colgroup>\r\n");
							}
						}
						else if (column.OutlineLevel > currentOutLine)
						{
							// Rising to a higher level opens one colgroup per level gained, each
							// carrying the span from FindColumnGroupSpan and the current column's
							// level.
							for(int group=currentOutLine; group<column.OutlineLevel; group++)
							{
								builder.Append(TabMe(tabLevel) + "<colgroup span=\"" + 
									FindColumnGroupSpan(sheet, column.Cells.FirstColumnIndex, column.OutlineLevel) + 
									"\" level=\"" + column.OutlineLevel + "\">\r\n");
								tabLevel++;
							}
						}
						currentOutLine = column.OutlineLevel;

						// A column Width of 2920 gives 2920 / 36.5 = 80 after truncation. The same
						// value is added to columnWidth, so a row header plus two such columns
						// gives a table width of 45 + 80 + 80 = 205.
						builder.Append(TabMe(tabLevel) + "<col width=" + ((int)(column.Width / SizeConversion)) + "></col>\r\n");
						columnWidth += ((int)(column.Width / SizeConversion));
						// The enumerator moves one step per real column. If there is no next
						// column, or it is not at the next index, the following index becomes a
						// gap.
						if (!columns.MoveNext())
						{
							dataRow = true;
						}
						else
						{
							column = (ExcelColumn)columns.Current;
							if (column.Cells.LastColumnIndex != (column_index + 1))
							{
								dataRow = true;
							}
						}
					}
				}
				// Close off any colgroups that are still active
				if (currentOutLine > 0)
				{
					// Levels still open after the last column are closed so the cols section is
					// balanced.
					for(int group=0; group<currentOutLine; group++)
					{
						tabLevel--;
						builder.Append(TabMe(tabLevel) + "</colgroup>\r\n");
					}
				}
				tabLevel--;
				builder.Append(TabMe(tabLevel) + "</cols>\r\n");

				// Now build the header columns
				dataRow = true;
                currentOutLine = 0;
				column = null;
				row = null;
				// Reset lets the header pass repeat the same walk from the first column.
				columns.Reset();

				if (options.ShowColumnHeaders)
				{
					builder.Append(TabMe(tabLevel) + "<thead>\r\n");
					tabLevel++;
					builder.Append(TabMe(tabLevel) + "<tr>\r\n");	// Header Row
					tabLevel++;

				
					// Find our starting point again
					if (options.ShowRowHeaders)
						builder.Append(TabMe(tabLevel) + "<th><M:V>&nbsp;</M:V></th>\r\n");
				
					// Same search for the starting column as in the cols pass.
					while (columns.MoveNext()) 
					{
						column = (ExcelColumn)columns.Current;
						if (column.Cells.FirstColumnIndex > startColumn) 
						{
							dataRow = true;
							break;
						}
						else if (column.Cells.FirstColumnIndex == startColumn) 
						{
							dataRow = false;
							break;
						}
					}

					for(int column_index = startColumn; column_index <= endColumn; column_index++)
					{
						// In a gap, the header cell is a plain th holding the column's letter
						// name. For a real column whose scaled width is under ColumnHeaderHeight,
						// the th gets a class with a smaller font: a Width of 438 scales to 12,
						// which is below 17, so the font is 6pt.
						if (dataRow)
						{
							builder.Append(TabMe(tabLevel) + "<th>" + ExcelColumnCollection.ColumnIndexToName(column_index) + "</th>\r\n");
							if (column != null)
							{
								if (column.Cells.FirstColumnIndex == (column_index + 1))
									dataRow = false;
							}
						}
						else
						{
							// Build a custom header because column width is too small to have a normal header
							if (((column.Width / SizeConversion) < ColumnHeaderHeight))
								builder.Append(TabMe(tabLevel) + "<th CLASS=" + AddStyle(styles, "font-weight:normal;font-family:Arial;font-size:" + ((int)(column.Width / SizeConversion) / 2) + "pt;" +
									"background-color:" + HTMLHelper.ToString(HeaderBackgroundColor) + ";" +
									HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Right, HTMLBorderStyles.Solid, HeaderBorderRightAndBottom, 1, HTMLSizeUnits.Pixels) + ";" + 
									HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Bottom, HTMLBorderStyles.Solid, HeaderBorderRightAndBottom, 1, HTMLSizeUnits.Pixels) + ";") + 
									">" + ExcelColumnCollection.ColumnIndexToName(column_index) + "</th>\r\n");
							else
								builder.Append(TabMe(tabLevel) + "<th>" + ExcelColumnCollection.ColumnIndexToName(column_index) + "</th>\r\n");
							// As in the cols pass, the enumerator advances once per real column to
							// decide whether the next index is a gap.
							if (columns.MoveNext())
							{
								column = (ExcelColumn)columns.Current;
								if (column.Cells.FirstColumnIndex == (column_index + 1))
									dataRow = false;
								else
									dataRow = true;
							}
							else
							{
								dataRow = true;
							}
						}
					}
					tabLevel--;
					builder.Append(TabMe(tabLevel) + "</tr>\r\n");
					tabLevel--;
					builder.Append(TabMe(tabLevel) + "</thead>\r\n");
				}

				// Now build the data rows
				columns.Reset();
				column = null;
				row = null;
			
				currentOutLine = 0;
				dataRow = true;
				// Rows use the same look-ahead: the enumerator stops on the first row at or after
				// startRow.
				while (rows.MoveNext()) 
				{
					row = (ExcelRow)rows.Current;
					if (row.Cells.FirstRowIndex > startRow) 
					{
						dataRow = true;
						break;
					}
					else if (row.Cells.FirstRowIndex == startRow)
					{
						dataRow = false;
						break;
					}
				}

				// DebugMode adds row markers and keeps the indentation; otherwise tabs and line
				// breaks are stripped at the end.
				for(int row_index = startRow; row_index <= endRow; row_index++)
				{
					if (options.DebugMode)
						builder.Append(TabMe(tabLevel) + "<!-- Start of Row " + (row_index+1) + "-->\r\n");
				
					// A gap row gets the fixed ColumnHeaderHeight and cells styled by BuildStyle.
					// Any open tbody is closed because a gap has outline level 0, and the empty
					// tbody levels written here come from the pending row's OutlineLevel.
					if (dataRow)
					{
						// Blank row, we can ignore any TBodys that are open since we will have attached a class
						// to insert a row height
						if (currentOutLine > 0)
						{
							if (options.DebugMode)
								builder.Append("<!--Close TBodys " + (row.OutlineLevel + 1) + " to " + currentOutLine + "-->\r\n");
						
							// IgnoreTBodys suppresses only the markup; currentOutLine is still
							// tracked, so later level changes are computed the same way.
							if (!options.IgnoreTBodys)
							{
								tabLevel--;
								builder.Append(TabMe(tabLevel) + "</tbody>\r\n");
								for(int level=(row.OutlineLevel+1); level<=(currentOutLine-1); level++)
								{
									tabLevel--;
									builder.Append(TabMe(tabLevel) + "<tbody level=\"" + level + "\"></tbody>\r\n");
								}
							}
							currentOutLine = 0;
						}

						builder.Append(TabMe(tabLevel) + "<tr height=\"" + ColumnHeaderHeight + "\">\r\n");
						rowHeight += ColumnHeaderHeight;
					}
					else
					{
						// Close off any TBodys
						// Open any Tbodys that need opening
						if (row.OutlineLevel != currentOutLine)
						{
							// Tbodys are never nested in the output: at most one is open, and
							// empty tbody elements carrying a level attribute stand in for the
							// levels passed over. Going from level 0 to 3 writes empty tbodys for
							// levels 1 and 2 and then opens level 3.
							if (row.OutlineLevel > currentOutLine)
							{
								if (currentOutLine > 0)
								{
									if (options.DebugMode)
										builder.Append("<!--Close Tbody " + currentOutLine + "-->\r\n");

									if (!options.IgnoreTBodys)
									{
										tabLevel--;
										builder.Append(TabMe(tabLevel) + "</tbody>\r\n");
									}
								}
							
								if (options.DebugMode)
									builder.Append("<!--Open TBodys " + (currentOutLine + 1) + " to " + row.OutlineLevel + "-->\r\n");

								if (!options.IgnoreTBodys)
								{
									for(int level=(currentOutLine+1); level<=row.OutlineLevel; level++)
									{
										if (level < row.OutlineLevel)
											builder.Append(TabMe(tabLevel) + "<tbody level=\"" + level + "\"></tbody>\r\n");
										else
											builder.Append(TabMe(tabLevel) + "<tbody level=\"" + level + "\">\r\n");
										tabLevel++;
									}
								}
							}
							else
							{
								if (options.DebugMode)
									builder.Append("<!--Close TBodys " + (row.OutlineLevel + 1) + " to " + currentOutLine + "-->\r\n");

								// Dropping from level 3 to 1 closes the open tbody, writes an
								// empty tbody for level 2, and then opens a tbody at level 1.
								if (!options.IgnoreTBodys)
								{
									tabLevel--;
									builder.Append(TabMe(tabLevel) + "</tbody>\r\n");
								
									for(int level=(row.OutlineLevel+1); level<=(currentOutLine-1); level++)
									{
										tabLevel--;
										builder.Append(TabMe(tabLevel) + "<tbody level=\"" + level + "\"></tbody>\r\n");
									}
								}
							
								if (row.OutlineLevel > 0)
								{
									if (options.DebugMode)
										builder.Append("<!--Open Tbody " + row.OutlineLevel + "-->\r\n");

									if (!options.IgnoreTBodys)
									{
										builder.Append(TabMe(tabLevel) + "<tbody level=\"" + row.OutlineLevel + "\">\r\n");
										tabLevel++;
									}
								}
							}
							currentOutLine = row.OutlineLevel;
						}

						// Real rows take their height from row.Height / 15.
						builder.Append(TabMe(tabLevel) + "<tr height=" + (row.Height / 15) + ">\r\n");
						rowHeight += ((int)(row.Height / SizeConversion));
					}

					tabLevel++;

					// Display the Row Header
					if (options.ShowRowHeaders)
					{
						// Same narrow-header rule as for columns: a Height of 180 gives 12, which
						// is below 17, so the row number uses a 6pt font class. Row numbers are
						// shown 1-based.
						if ((row.Height / 15) < ColumnHeaderHeight)
							builder.Append(TabMe(tabLevel) + "<th CLASS=" + AddStyle(styles, "font-weight:normal;font-family:Arial;font-size:" + (row.Height / 15 / 2) + "pt;" +
								"background-color:" + HTMLHelper.ToString(HeaderBackgroundColor) + ";" +
								HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Right, HTMLBorderStyles.Solid,  HeaderBorderRightAndBottom, 1, HTMLSizeUnits.Pixels) + ";" + 
								HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Bottom, HTMLBorderStyles.Solid, HeaderBorderRightAndBottom, 1, HTMLSizeUnits.Pixels) + ";") +
								">" + (row_index + 1) + "</th>\r\n");
						else
							builder.Append(TabMe(tabLevel) + "<th>" + (row_index+1) + "</th>\r\n");
					} 

					// Row with data, we need to output that content
					if (dataRow)
					{
						// Every cell of a gap row is an empty placeholder styled from the sheet
						// cell at that position. The same cell is passed for the right and bottom
						// borders, and the dynamic border options are off.
						for(int column_index = startColumn; column_index <= endColumn; column_index++)
						{
							builder.Append(TabMe(tabLevel) + "<td " +
								BuildStyle(styles, sheet.Cells[row_index, column_index], IndividualBorder.Right, sheet.Cells[row_index, column_index], IndividualBorder.Bottom,
								sheet.Cells[row_index, column_index].Style, options.ShowDefaultGridlines, true, 
								column_index == startColumn && !options.ShowRowHeaders, 
								row_index == startRow && !options.ShowColumnHeaders, false, false,
								"", "", sheet.Rows[row_index], sheet.Columns[column_index])
								+ "><M:V>&nbsp;</M:V></td>\r\n");
						}
						// A gap does not advance the enumerator; when the pending row sits at the
						// next index, the next iteration renders it as a real row. With no row at
						// all, every remaining index stays a gap.
						if (row != null) 
						{
							if (row.Cells.FirstRowIndex == (row_index + 1))
								dataRow = false;						
						}
						else
						{
							dataRow = true;
						}
					} 
					else 
					{
						for(int column_index = startColumn; column_index <= endColumn; column_index++)
						{
							// Cells are addressed relative to the row, using the absolute column
							// index; a null cell writes no td for that position.
							if (row.Cells[0, column_index] != null)
							{
								string strVal = "&nbsp;";
								bool fakeTDSpacer = false;

								// An empty value becomes a hidden non-breaking space placeholder.
								if (row.Cells[0, column_index].Value == null)
								{
									strVal = "&nbsp;";
									fakeTDSpacer = false;
								}
								else
								{
									// The cell's number format drives the text. The column width
									// scaled by SizeConversion and a font built from the cell
									// style, with its size divided by 20, are passed along with
									// the value.
									ExcelValueFormatter formatter = new ExcelValueFormatter(row.Cells[0, column_index].Style.NumberFormat);
									ExcelValue value = null;
									// A double shown with a date format is converted to a DateTime
									// first, so the formatter receives a date.
									if (formatter.Type == ExcelFormatType.Date && row.Cells[0, column_index].Value.GetType() == typeof(double))
									{
										value = formatter.ToValue(ExcelCell.ConvertExcelNumberToDateTime((double)row.Cells[0, column_index].Value), 
											(int)(sheet.Columns[column_index].Width / SizeConversion), 
											new Font(row.Cells[0, column_index].Style.Font.Name, row.Cells[0, column_index].Style.Font.Size / 20));
									}
									else
									{
										value = formatter.ToValue(row.Cells[0, column_index].Value, 
											(int)(sheet.Columns[column_index].Width / SizeConversion), 
											new Font(row.Cells[0, column_index].Style.Font.Name, row.Cells[0, column_index].Style.Font.Size / 20));
									}
									strVal = value.Value;
									// A colour from the formatter is written into the worksheet
									// cell's own style. BuildStyleNew, called later for this cell,
									// picks it up in its color rule, so the workbook object
									// changes as a side effect.
									if (value.OverriddenColor)
										row.Cells[0, column_index].Style.Font.Color = value.Color;

									// Text that is blank after formatting is treated like an empty
									// cell; anything else counts as visible content and gets
									// alignment.
									if (strVal.Trim() == "")
									{
										strVal = "&nbsp";
										fakeTDSpacer = false;
									}
									else
									{
										fakeTDSpacer = true;
									}
								}

								bool ignoreCell = false;
								// Only the top-left cell of a merged range writes a td; the other
								// cells are skipped because the spans cover them.
								if (row.Cells[0, column_index].MergedRange != null)
								{
									// If the cell isn't the first in the merge range, we should skip it
									if (row.Cells[0, column_index].MergedRange.FirstColumnIndex != column_index 
										|| row.Cells[0, column_index].MergedRange.FirstRowIndex != row.Cells.FirstRowIndex)
									{
										ignoreCell = true;
									}
								}

								if (!ignoreCell)
								{
									builder.Append(TabMe(tabLevel) + "<td ");
									// rowspan and colspan come from the merged range's Height and
									// Width.
									if (row.Cells[0, column_index].MergedRange != null)
										builder.Append("rowspan=" + row.Cells[0, column_index].MergedRange.Height + 
											" colspan=" + row.Cells[0, column_index].MergedRange.Width + 
											" ");
								
									string align = "";
									string valign = "";
									// Alignment is computed only for visible content. Placeholders
									// leave align and valign empty, and BuildStyleNew writes no
									// alignment for them.
									if (fakeTDSpacer)
									{
										switch(row.Cells[0, column_index].Style.HorizontalAlignment)
										{
											case HorizontalAlignmentStyle.Center:
											case HorizontalAlignmentStyle.CenterAcross:
												align = "center";
												break;
											case HorizontalAlignmentStyle.Right:
												align = "right";
												break;
											// General alignment depends on the value type: double,
											// int and DateTime go right, while strings and any
											// other type go left. Vertical alignments other than
											// bottom, center and top leave valign empty.
											case HorizontalAlignmentStyle.General:
												if (row.Cells[0, column_index].Value.GetType() == typeof(string))
													align = "left";
												else if (row.Cells[0, column_index].Value.GetType() == typeof(double))
													align = "right";
												else if (row.Cells[0, column_index].Value.GetType() == typeof(int))
													align = "right";
												else if (row.Cells[0, column_index].Value.GetType() == typeof(DateTime))
													align = "right";
												else
													align = ("left");
												break;
											default:
												align = ("left");
												break;
										}
										switch(row.Cells[0, column_index].Style.VerticalAlignment)
										{
											case VerticalAlignmentStyle.Bottom:
												valign = "bottom"; 
												break;
											case VerticalAlignmentStyle.Center:
												valign = "center";
												break;
											case VerticalAlignmentStyle.Top:
												valign = "top";
												break;
										}
									}
									bool renderLeftBorder = false;
									bool renderTopBorder = false;
									bool dynamicRightBorder = false;
									bool dynamicBottomBorder = false;
									// Left and top edges are forced only on the first rendered
									// column or row, or on sheet column or row 0, and only when no
									// header would draw that edge.
									if (column_index == 0 || column_index == startColumn)
										renderLeftBorder = !options.ShowRowHeaders;

									CellStyle style = GetStyleForCell(sheet, row_index, column_index);
									if (column_index < (endColumn-1) && style.Borders[IndividualBorder.Right].LineStyle == LineStyle.None)
									{
										// We may need to check to see if this cell will apply the default left border to the next column
										if (GetStyleForCell(sheet, row_index, column_index+1).Borders[IndividualBorder.Left].LineStyle != LineStyle.None)
											dynamicRightBorder = true;
										else
											if (GetStyleForCell(sheet, row_index, column_index+1).FillPattern.PatternStyle == FillPatternStyle.Solid)
											dynamicRightBorder = true;
									}

									if (row_index == startRow || row_index == 0)
										renderTopBorder = !options.ShowColumnHeaders;

									if (row_index < (endRow-1) && style.Borders[IndividualBorder.Bottom].LineStyle == LineStyle.None)
									{
										// We may need to check to see if this cell will apply the default top border to the next row
										if (GetStyleForCell(sheet, row_index+1, column_index).Borders[IndividualBorder.Top].LineStyle != LineStyle.None)
											dynamicBottomBorder = true;
										else
											if (GetStyleForCell(sheet, row_index+1, column_index).FillPattern.PatternStyle == FillPatternStyle.Solid)
											dynamicBottomBorder = true;
									}

									// BuildStyleNew receives isEmpty as the opposite of
									// fakeTDSpacer. It also receives endRow and endColumn, so
									// neighbour lookups stop at the edge of the rendered area.
									builder.Append(BuildStyleNew(styles, sheet, row_index, column_index, renderLeftBorder, renderTopBorder, 
										options.ShowDefaultGridlines, !fakeTDSpacer, align, valign, endRow, endColumn) + ">");

									// Placeholder text goes inside an M:V element, which the
									// generated style block hides; visible text is written bare.
									if (fakeTDSpacer==false)
										builder.Append("<M:V>");
									builder.Append(strVal);
									if (fakeTDSpacer==false)
										builder.Append("</M:V>");
									builder.Append("</td>\r\n");
								}
							}
						}

						// After a real row the enumerator advances, and the next index is real
						// only if the following row starts exactly there.
						if (rows.MoveNext()) 
						{
							row = (ExcelRow)rows.Current;
							if (row.Cells.FirstRowIndex == (row_index + 1))
								dataRow = false;
							else
								dataRow = true;
						}
						else
						{
							dataRow = true;
						}
					} // else (!dataRow)

					tabLevel--;
					builder.Append(TabMe(tabLevel) + "</tr>\r\n");
					if (options.DebugMode)
						builder.Append(TabMe(tabLevel) + "<!-- End of Row " + (row_index+1) + "-->\r\n");
				}

				// Make sure we close off all currently open TBodys
				if (currentOutLine > 0)
				{
					if (options.DebugMode)
						builder.Append("<!--Close TBodys " + (row.OutlineLevel + 1) + " to " + currentOutLine + "-->\r\n");

					// After the last row, any open tbody is closed the same way as in the gap
					// branch.
					if (!options.IgnoreTBodys)
					{
						tabLevel--;
						builder.Append(TabMe(tabLevel) + "</tbody>\r\n");
						for(int level=(row.OutlineLevel+1); level<=(currentOutLine-1); level++)
						{
							tabLevel--;
							builder.Append(TabMe(tabLevel) + "<tbody level=\"" + level + "\"></tbody>\r\n");
						}
					}
	
					currentOutLine = 0;
				}

				builder.Append("</Table>\r\n");
				// The style block, built from every class collected during this call, is placed
				// before the table, so the result is a head element followed by the table.
				string content = ExcelToHTMLConverter.BuildStyles(styles) + builder.ToString();

				// With row headers and two 80-wide columns, the placeholder becomes " width=205".
				content = content.Replace("<!--TOTALWIDTH-->\r\n", " width=" + columnWidth);
				if (options.DebugMode == false)
				{
					// Outside DebugMode, every tab and CRLF pair is removed from the whole string,
					// including any inside cell text or style rules.
					content = content.Replace("\t", "");
					content = content.Replace("\r\n", "");
				}
				// The HTML is carried in the ExtraObject of the ExcelToHTMLResult.
				retVal.ExtraObject = content;
				return retVal;
			}
			catch (Exception err)
			{
				return AgoraResult.FromException(err);;
			}


		}

		/// <summary>
		/// Simply returns a string(number of iterations) mapped on to a TAB character, used
		/// simply to build out debug code.
		/// </summary>
		/// <param name="count">How many iterations the TAB character should be returned</param>
		/// <returns>The string of TAB's of length of count</returns>
		private static string TabMe(int count)
		{
			// A count of zero or less returns an empty string.
			string strTab = "";
			for(int i=0; i<count; i++)
				strTab += "\t";
			return strTab;
		}

		/// <summary>
		/// Simple converts the Excel font weight to an html font weight
		/// </summary>
		/// <param name="font"></param>
		/// <returns></returns>
		private static HTMLFontWeights GetWeight(ExcelFont font)
		{
			// 700 and 400 map to the named Bold and Normal weights. Other values fall into
			// hundred-wide buckets rounded down: 650 gives w600, and anything from 900 up gives
			// w900.
			if (font.Weight == 700)
				return HTMLFontWeights.Bold;
			else if (font.Weight == 400)
				return HTMLFontWeights.Normal;
			else if (font.Weight < 200)
				return HTMLFontWeights.w100;
			else if (font.Weight < 300)
				return HTMLFontWeights.w200;
			else if (font.Weight < 400)
				return HTMLFontWeights.w300;
			else if (font.Weight < 500)
				return HTMLFontWeights.w400;
			else if (font.Weight < 600)
				return HTMLFontWeights.w500;
			else if (font.Weight < 700)
				return HTMLFontWeights.w600;
			else if (font.Weight < 800)
				return HTMLFontWeights.w700;
			else if (font.Weight < 900)
				return HTMLFontWeights.w800;
			else
				return HTMLFontWeights.w900;
		}

		/// <summary>
		/// Returns the cell's own style unless it is default. In that case a non-default row style
		/// wins over a non-default column style, and when all three are default the cell's style is
		/// returned anyway.
		/// </summary>
		private static GemBox.ExcelLite.CellStyle GetStyleForCell(ExcelWorksheet sheet, int row, int column)
		{
			CellStyle style = null;

			if (sheet.Cells[row, column].IsStyleDefault)
			{
				if (!sheet.Columns[column].IsStyleDefault)
					style = sheet.Columns[column].Style;
				if (!sheet.Rows[row].IsStyleDefault)
					style = sheet.Rows[row].Style;
			}

			if (style == null)
				style = sheet.Cells[row, column].Style;
			
			return style;
		}

		private static string BuildStyleNew(Hashtable styles, ExcelWorksheet sheet, int r, int c, 
			bool forceLeft, bool forceTop, bool showDefaultLines, bool isEmpty, string align, string valign,
			int endRow, int endColumn)
		{
			StringBuilder builder = new StringBuilder();
			CellStyle style = null;
			CellStyle borderStyle = null;
			IndividualBorder location = IndividualBorder.Right;

			// Uses the same precedence as GetStyleForCell, but style stays null when cell, row and
			// column are all default, and then no background is written.
			if (sheet.Cells[r, c].IsStyleDefault)
			{
				// Style is set at the column level
				if (!sheet.Columns[c].IsStyleDefault)
					style = sheet.Columns[c].Style;

				// Style is set from the row
				if (!sheet.Rows[r].IsStyleDefault)
					style = sheet.Rows[r].Style;
			}
			else
			{
				// There is a specific style set for this cell
				style = sheet.Cells[r, c].Style;
			}

			if (style != null)
			{
				// The background color
				FillPatternStyle pattern = style.FillPattern.PatternStyle;
				if (pattern == FillPatternStyle.Solid)
					builder.Append("background-color:" + HTMLHelper.ToString(style.FillPattern.PatternForegroundColor) + ";");
			}

			// Build the text formatting and alignment
			if (isEmpty)
			{
				// Placeholder cells get a 1pt font instead of colour and alignment.
				builder.Append("font-size:1pt;");
			}
			else
			{
				builder.Append("text-align:" + align + ";vertical-align:" + valign + ";");
				// Font colour and face come from the first non-default style among cell, row and
				// column, in that order. When all are default, only the alignment is written.
				if (!sheet.Cells[r, c].IsStyleDefault)
				{
					builder.Append("color:" + HTMLHelper.ToString(sheet.Cells[r, c].Style.Font.Color) + ";");
					builder.Append(HTMLHelper.GetHTMLFont(sheet.Cells[r, c].Style.Font.Name, 
						sheet.Cells[r, c].Style.Font.Size / 20, HTMLSizeUnits.Point, 
						ExcelToHTMLConverter.GetWeight(sheet.Cells[r, c].Style.Font),
						sheet.Cells[r, c].Style.Font.Italic ? HTMLFontStyles.Italic : HTMLFontStyles.Normal));
				}
				else if (!sheet.Rows[r].IsStyleDefault)
				{
					builder.Append("color:" + HTMLHelper.ToString(sheet.Rows[r].Style.Font.Color) + ";");
					builder.Append(HTMLHelper.GetHTMLFont(sheet.Rows[r].Style.Font.Name, sheet.Rows[r].Style.Font.Size / 20, 
						HTMLSizeUnits.Point, ExcelToHTMLConverter.GetWeight(sheet.Rows[r].Style.Font),
						sheet.Rows[r].Style.Font.Italic ? HTMLFontStyles.Italic : HTMLFontStyles.Normal));
				}
				else if (!sheet.Columns[c].IsStyleDefault)
				{
					builder.Append("color:" + HTMLHelper.ToString(sheet.Columns[c].Style.Font.Color) + ";");
					builder.Append(HTMLHelper.GetHTMLFont(sheet.Columns[c].Style.Font.Name, sheet.Columns[c].Style.Font.Size / 20, 
						HTMLSizeUnits.Point, ExcelToHTMLConverter.GetWeight(sheet.Columns[c].Style.Font),
						sheet.Columns[c].Style.Font.Italic ? HTMLFontStyles.Italic : HTMLFontStyles.Normal));
				}
			}

			// Build the top and bottom - We may render one, although both may be valid as well
			// If we are not rendering a specific border as the browser renders starting from left, we need
			// to set it to the default, also if we are rendering default grid lines we need to set the
			// default for each border.

			if (forceLeft)
			{
				// The forced left and top edges read the cell's own style, not the resolved one.
				// An edge with no line and no fill gets the grey default only when gridlines are
				// shown; otherwise the cell's line pattern and colour for that side are written.
				if (sheet.Cells[r, c].Style.Borders[IndividualBorder.Left].LineStyle == LineStyle.None
					&& sheet.Cells[r, c].Style.FillPattern.PatternStyle == FillPatternStyle.None)
				{
					if (showDefaultLines)	// We have to handle "force" a different way depending on whether we are rendering the grid lines
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Left) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Left) + ":1px " + HTMLHelper.ToString(GetBorderStyle(sheet.Cells[r, c].Style.Borders[IndividualBorder.Left].LineStyle)) 
						+ " " + HTMLHelper.ToString(sheet.Cells[r, c].Style.Borders[IndividualBorder.Left].LineColor) + ";");
				}
			}

			if (forceTop)
			{
				if (sheet.Cells[r, c].Style.Borders[IndividualBorder.Top].LineStyle == LineStyle.None
					&& sheet.Cells[r, c].Style.FillPattern.PatternStyle == FillPatternStyle.None)
				{
					if (showDefaultLines)	// We have to handle "force" a different way depending on whether we are rendering the grid lines
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Top) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Top) + ":1px " + HTMLHelper.ToString(GetBorderStyle(sheet.Cells[r, c].Style.Borders[IndividualBorder.Top].LineStyle)) 
						+ " " + HTMLHelper.ToString(sheet.Cells[r, c].Style.Borders[IndividualBorder.Top].LineColor) + ";");
				}
			}

			// Now figure out the right and bottom - We will always render one or the other
			borderStyle = null;
			location = IndividualBorder.Right;
			// The right edge prefers an explicit border: the cell's own right border, or else the
			// left border of the next cell when it lies before endColumn and has a non-default
			// style. When the cell style is default, the column-level styles are consulted the
			// same way.
			if (!sheet.Cells[r, c].Style.IsDefault)
			{
				if (sheet.Cells[r, c].Style.Borders[IndividualBorder.Right].LineStyle == LineStyle.None)
				{
					if ((c < endColumn) && !sheet.Cells[r, c+1].Style.IsDefault)
					{
						borderStyle = sheet.Cells[r, c+1].Style;
						location = IndividualBorder.Left;
					}
				}
				else
				{
					borderStyle = sheet.Cells[r, c].Style;
					location = IndividualBorder.Right;
				}
			}
			else if (!sheet.Columns[c].IsStyleDefault)
			{
				if (sheet.Columns[c].Style.Borders[IndividualBorder.Right].LineStyle == LineStyle.None)
				{
					if ((c < endColumn) && !sheet.Columns[c+1].Style.IsDefault)
					{
						borderStyle = sheet.Columns[c+1].Style;
						location = IndividualBorder.Left;
					}
				}
				else
				{
					borderStyle = sheet.Columns[c].Style;
					location = IndividualBorder.Right;
				}
			}

			// With no explicit border, the fill decides. A solid fill on this cell's resolved
			// style, or failing that on the neighbour's, colours the 1px edge. A neighbour style
			// without a solid fill gives the grey default, and with no style at all the grey line
			// appears only when gridlines are shown.
			if (borderStyle == null)
			{
				CellStyle bkStyle = style;
				if (bkStyle != null)
				{
					if (bkStyle.FillPattern.PatternStyle != FillPatternStyle.Solid)
						bkStyle = null;
				}

				// The neighbour is the next cell if it has its own style; otherwise it is column
				// c+1 or row r, with the row winning when both are set.
				if (bkStyle == null && c < endColumn)
				{
					if (!sheet.Cells[r, c+1].IsStyleDefault)
						bkStyle = sheet.Cells[r, c+1].Style;
					else 
					{
						if (!sheet.Columns[c+1].IsStyleDefault)
							bkStyle = sheet.Columns[c+1].Style;
						if (!sheet.Rows[r].IsStyleDefault)
							bkStyle = sheet.Rows[r].Style;
					}
				}

				if (bkStyle != null)
				{
					if (bkStyle.FillPattern.PatternStyle == FillPatternStyle.Solid)
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(bkStyle.FillPattern.PatternForegroundColor) + ";");
					else
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");

				}
				else if (showDefaultLines)
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
			}
			else
			{
				// Every border is written 1px wide; GetBorderStyle only picks the line pattern, so
				// medium and thick Excel lines render at the same width as thin ones.
				builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(ExcelToHTMLConverter.GetBorderStyle(borderStyle.Borders[location].LineStyle)) + " " + HTMLHelper.ToString(borderStyle.Borders[location].LineColor) + ";");
			}

			borderStyle = null;
			location = IndividualBorder.Bottom;
			// The bottom edge mirrors the right-edge logic one row down: the cell's bottom border,
			// or else the next row's top border. A row-level style takes the cell's place when the
			// cell style is default.
			if (!sheet.Cells[r, c].IsStyleDefault)
			{
				if (sheet.Cells[r, c].Style.Borders[IndividualBorder.Bottom].LineStyle == LineStyle.None)
				{
					// The next row must exist in the row collection before its cell is inspected.
					if ((r < endRow) && (sheet.Rows[r+1] != null) && !sheet.Cells[r+1, c].IsStyleDefault)
					{
						borderStyle = sheet.Cells[r+1, c].Style;
						location = IndividualBorder.Top;
					}
				}
				else
				{
					borderStyle = sheet.Cells[r, c].Style;
					location = IndividualBorder.Bottom;
				}
			}
			else if (!sheet.Rows[r].IsStyleDefault)
			{
				if (sheet.Rows[r].Style.Borders[IndividualBorder.Bottom].LineStyle == LineStyle.None)
				{
					if ((r < endRow) && !sheet.Rows[r+1].Style.IsDefault)
					{
						borderStyle = sheet.Rows[r+1].Style;
						location = IndividualBorder.Top;
					}
				}
				else
				{
					borderStyle = sheet.Rows[r].Style;
					location = IndividualBorder.Bottom;
				}
			}

			if (borderStyle == null)
			{
				CellStyle bkStyle = style;
				if (bkStyle != null)
				{
					if (bkStyle.FillPattern.PatternStyle != FillPatternStyle.Solid)
						bkStyle = null;
				}

				// The bottom fill fallback checks the cell below first; otherwise it uses column c
				// or row r+1, with the row winning when both are set.
				if (bkStyle == null && r < endRow)
				{
					if (!sheet.Cells[r+1, c].IsStyleDefault)
						bkStyle = sheet.Cells[r+1, c].Style;
					else 
					{
						if (!sheet.Columns[c].IsStyleDefault)
							bkStyle = sheet.Columns[c].Style;
						if (!sheet.Rows[r+1].IsStyleDefault)
							bkStyle = sheet.Rows[r+1].Style;
					}
				}

				if (bkStyle != null)
				{
					if (bkStyle.FillPattern.PatternStyle == FillPatternStyle.Solid)
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(bkStyle.FillPattern.PatternForegroundColor) + ";");
					else
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else if (showDefaultLines)
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
			}
			else
			{
				builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(ExcelToHTMLConverter.GetBorderStyle(borderStyle.Borders[location].LineStyle)) + " " + HTMLHelper.ToString(borderStyle.Borders[location].LineColor) + ";");
			}

			return " CLASS=\"" + AddStyle(styles, builder.ToString()) + "\"";
		}

		/// <summary>
		/// Styles a cell directly from the given style, without resolving cell, row and column;
		/// InternalConvert uses it for gap-row cells. Left and top edges, like the right edge, are
		/// read from rightBorderCell.
		/// </summary>
		private static string BuildStyle(Hashtable styles, ExcelCell rightBorderCell, IndividualBorder rightBorderLocation, ExcelCell bottomBorderCell, 
			IndividualBorder bottomBorderLocation, CellStyle style,
			bool showDefaultGridlines, bool isEmpty, bool renderLeftBorder, bool renderTopBorder, bool dynamicRightBorder, bool dynamicBottomBorder,
			string align, string valign, ExcelRow row, ExcelColumn column)
		{
			StringBuilder builder = new StringBuilder();

			// The background color
			FillPatternStyle pattern = style.FillPattern.PatternStyle;
			// A solid fill on the given style sets the background colour.
			if (pattern == FillPatternStyle.Solid)
				builder.Append("background-color:" + HTMLHelper.ToString(style.FillPattern.PatternForegroundColor) + ";");

			if (!isEmpty)
			{
				builder.Append("color:" + HTMLHelper.ToString(style.Font.Color) + ";");
				builder.Append(HTMLHelper.GetHTMLFont(style.Font.Name, style.Font.Size / 20, HTMLSizeUnits.Point, 
					ExcelToHTMLConverter.GetWeight(style.Font), style.Font.Italic ? HTMLFontStyles.Italic : HTMLFontStyles.Normal));
				builder.Append("text-align:" + align + ";vertical-align:" + valign + ";");
			}
			else
				builder.Append("font-size:1pt;");

			// The border, final border in the grid
			if (dynamicRightBorder)
			{
				// A dynamic right edge is drawn only when the style is not default, and it always
				// uses the style's pattern foreground colour.
				if (!style.IsDefault)
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(style.FillPattern.PatternForegroundColor) + ";");
				}
			}
			else
			{
				// Otherwise the chosen side of rightBorderCell decides. No line and no fill gives
				// grey only when gridlines are shown; anything else writes that side's pattern and
				// colour.
				if (rightBorderCell.Style.Borders[rightBorderLocation].LineStyle == LineStyle.None
					&& rightBorderCell.Style.FillPattern.PatternStyle == FillPatternStyle.None)
				{
					if (showDefaultGridlines)
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":1px " + HTMLHelper.ToString(ExcelToHTMLConverter.GetBorderStyle(rightBorderCell.Style.Borders[rightBorderLocation].LineStyle)) + " " + HTMLHelper.ToString(rightBorderCell.Style.Borders[rightBorderLocation].LineColor) + ";");
				}
			}

			// The final border in the grid
			if (dynamicBottomBorder)
			{
				// A dynamic bottom edge is drawn only when the bottom cell has its own style,
				// coloured with that cell's fill foreground.
				if (!bottomBorderCell.IsStyleDefault)
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(bottomBorderCell.Style.FillPattern.PatternForegroundColor) + ";");
				}
			}
			else
			{
				if (bottomBorderCell.Style.Borders[bottomBorderLocation].LineStyle == LineStyle.None
					&& bottomBorderCell.Style.FillPattern.PatternStyle == FillPatternStyle.None)
				{
					if (showDefaultGridlines)
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":1px " + HTMLHelper.ToString(ExcelToHTMLConverter.GetBorderStyle(bottomBorderCell.Style.Borders[bottomBorderLocation].LineStyle)) + " " + HTMLHelper.ToString(bottomBorderCell.Style.Borders[bottomBorderLocation].LineColor) + ";");
				}
			}

			// The left border
			if (renderLeftBorder)
			{
				if (rightBorderCell.Style.Borders[IndividualBorder.Left].LineStyle == LineStyle.None
					&& rightBorderCell.Style.FillPattern.PatternStyle == FillPatternStyle.None)
				{
					if (showDefaultGridlines)
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Left) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Left) + ":1px " + HTMLHelper.ToString(ExcelToHTMLConverter.GetBorderStyle(rightBorderCell.Style.Borders[IndividualBorder.Left].LineStyle)) + " " + HTMLHelper.ToString(rightBorderCell.Style.Borders[IndividualBorder.Left].LineColor) + ";");
				}
			}

			// The top border
			if (renderTopBorder)
			{
				if (rightBorderCell.Style.Borders[IndividualBorder.Top].LineStyle == LineStyle.None
					&& rightBorderCell.Style.FillPattern.PatternStyle == FillPatternStyle.None)
				{
					if (showDefaultGridlines)
						builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Top) + ":1px " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(BorderDefault) + ";");
				}
				else
				{
					builder.Append(HTMLHelper.ToString(HTMLBorderLocations.Top) + ":1px " + HTMLHelper.ToString(ExcelToHTMLConverter.GetBorderStyle(rightBorderCell.Style.Borders[IndividualBorder.Top].LineStyle)) + " " + HTMLHelper.ToString(rightBorderCell.Style.Borders[IndividualBorder.Top].LineColor) + ";");
				}
			}

			return " CLASS=\"" + AddStyle(styles, builder.ToString()) + "\"";
		}

		private static HTMLBorderStyles GetBorderStyle(LineStyle line)
		{
			// Thickness is dropped, and unlisted line styles fall back to solid.
			switch (line)
			{
				case LineStyle.None:
					return HTMLBorderStyles.None;
				case LineStyle.Thin:
				case LineStyle.Medium:
				case LineStyle.Thick:
				case LineStyle.Hair:
					return HTMLBorderStyles.Solid;
				case LineStyle.DoubleLine:
					return HTMLBorderStyles.Double;
				case LineStyle.Dotted:
				case LineStyle.DashDotDot:
				case LineStyle.MediumDashDotDot:
				case LineStyle.SlantDashDot:   
					return HTMLBorderStyles.Dotted;
				case LineStyle.Dashed:
				case LineStyle.MediumDashed:
				case LineStyle.DashDot:
				case LineStyle.MediumDashDot:
					return HTMLBorderStyles.Dashed;
				default:
					return HTMLBorderStyles.Solid;
			}
		}
		private static string AddStyle(Hashtable styles, string style)
		{
			// Identical CSS text reuses one class. Names come from the count before insertion: the
			// first new text becomes "s0", a repeat returns "s0", and the next distinct text
			// becomes "s1".
			if (!styles.ContainsKey(style))
			{
				styles.Add(style, "s" + styles.Count);
			}
			return (string)styles[style];
		}
		
		private static string BuildStyles(Hashtable styles)
		{
			StringBuilder builder = new StringBuilder();
			builder.Append("<head>\r\n");
			builder.Append("\t<style TYPE=\"text/css\">\r\n");
			builder.Append("\t<!--\r\n");
			// Hashtable enumeration order is unspecified, so the rules may appear in any order.
			// Each class name is unique, so the order does not change which rule applies.
			IEnumerator Keys = styles.Keys.GetEnumerator();
			while(Keys.MoveNext())
			{
				builder.Append("\t\t." + styles[Keys.Current] + "{" + Keys.Current + "}\r\n");
			}
			// The backslash escapes the colon, so this selector matches the M:V placeholder
			// elements and hides them.
			builder.Append("\t\tM\\:V{visibility:hidden}\r\n");
			// Default look of every header cell; narrow headers override the font size through
			// their own class.
			builder.Append("\t\tth{font-weight: normal;font-family:Arial;font-size:10pt;background-color:" + 
				HTMLHelper.ToString(HeaderBackgroundColor) + ";" + 
				HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Right, HTMLBorderStyles.Solid, HeaderBorderRightAndBottom, 1, HTMLSizeUnits.Pixels) + ";" + 
				HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Bottom, HTMLBorderStyles.Solid, HeaderBorderRightAndBottom, 1, HTMLSizeUnits.Pixels) + ";}\r\n");

			// Make sure header rows and columns for top and left border
			builder.Append("\t\tthead th{border-top:1px solid #ACA899;}\r\n");
			// Column headers in thead get a top edge and row headers in tbody a left edge; the th
			// rule above supplies their right and bottom edges.
			builder.Append("\t\ttbody th{border-left:1px solid #ACA899;}\r\n");
			builder.Append("\t-->\r\n");
			builder.Append("\t</style>\r\n");
			builder.Append("</head>\r\n");
			return builder.ToString();
		}
	}
}
