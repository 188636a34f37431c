#region Using Directives

using Agora.Common.HTML;
using Agora.Common.Spread.HTML.Options;
using Agora.Common.Spread.Results;

using FarPoint.CalcEngine;
using FarPoint.Win;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;
using FarPoint.Win.Spread.Model;

using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;

#endregion

namespace Agora.Common.Spread.HTML
{
  /// <summary>
  /// Converts a SheetView from an FpSpread to a well formed HTML Table
  /// </summary>
  /// <remarks>
  /// <para>
  /// All Column,Row and Cell properties from the original SheetView will be preserved 
  /// </para>
  /// <para>
  /// The resulting HTML Table will use a minimal amount of space as it will utilize a seperate style for each unique column,row and cell style
  /// </para>
  /// <para>
  /// The class also supports paging the resulting HTML into seperate tables - based on the attributes paging and page break attributes of the Spread/Sheet
  /// </para>
  /// </remarks>
  public partial class SpreadToHTML
  {
    #region Class/Member Variables

    /// <summary>
    /// Max Width Fudge when calculating the extra width needed for cell spanning
    /// </summary>
    public static int AUTOSPAN_WIDTH_FUDGE = 5;

    /// <summary>
    /// Spread Header BackGround Color
    /// </summary>
    private static Color HeaderBackground = Color.FromArgb(236,233,216);

    /// <summary>
    /// Spread Header Bottom/Right Border
    /// </summary>
    private static Color HeaderBorderRightAndBottom = Color.FromArgb(172,168,153);

    /// <summary>
    /// Spread Header Top/Left Border
    /// </summary>
    private static Color HeaderBorderTopAndLeft = Color.FromArgb(255,255,255);

    /// <summary>
    /// Spread Header Default Border Color
    /// </summary>
    private static Color HeaderBorderDefault = Color.FromArgb(211,211,211);

    /// <summary>
    /// Paged Region
    /// </summary>
    /// <remarks>
    /// Defines a start and end row/column pair in which
    /// a page may be defined as
    /// </remarks>
    private class SpreadPagedRegion
    {
      /// <summary>
      /// The Starting Row/Column for the paged region
      /// </summary>
      public int Start;

      /// <summary>
      /// The Ending Row/Column for the paged region
      /// </summary>
      public int End;
      
      /// <summary>
      /// Creates a SpreadPagedRegion
      /// </summary>
      /// <param name="start">The Starting Row/Column for the paged region</param>
      /// <param name="end">The Ending Row/Column for the paged region</param>
      public SpreadPagedRegion(int start, int end)
      {
        Start = start;
        End = end;
      }
    }

    /// <summary>
    /// These marker strings must not appear in cell text, because every occurrence in the final
    /// HTML is replaced.
    /// </summary>
    private const string PLACEHOLDER_TOTALWIDTH = "%%TOTAL WIDTH%%";
    private const string PLACEHOLDER_TOTALHEIGHT = "%%TOTAL HEIGHT%%";

    /// <summary>
    /// The Internal FpSpread Object
    /// </summary>
    private FpSpread _spread = null;

    /// <summary>
    /// The Internal Selected Sheet Index
    /// </summary>
    private int _selectedSheet = 0;

    /// <summary>
    /// The Internal Array of Paged Rows
    /// Object Type: SpreadPagedRegion
    /// </summary>
    private ArrayList _pagedRows = new ArrayList();

    /// <summary>
    /// The Internal Array of Paged Columns
    /// Object Type: SpreadPagedRegion
    /// </summary>
    private ArrayList _pagedColumns = new ArrayList();

    #endregion

    /// <summary>
    /// Default Constructor
    /// </summary>
    /// <remarks>
    /// Creates a SpreadToHTML Object with a internal FpSpread instance
    /// Use Open method to load an external Spread File
    /// </remarks>
    public SpreadToHTML()
    {
      _spread = new FpSpread();
    }

    /// <summary>
    /// Cleans up internal spread object
    /// </summary>
    public void CleanUp()
    {
      _spread = null;
    }

    /// <summary>
    /// Opens/Loads a Spread File
    /// </summary>
    /// <param name="filename">The File To Load</param>
    /// <returns>A Boolean indicating if File opened successfully</returns>
    public bool OpenFile(string filename)
    {
      // Loading a new file resets paging and goes back to the first sheet, since old regions
      // belong to the previous content.
      _pagedColumns.Clear();
      _pagedRows.Clear();
      _selectedSheet = 0;
      return _spread.Open(filename);
    }

    /// <summary>
    /// Sets the Internal FpSpread instance
    /// </summary>
    /// <param name="spread">External FpSpread Object</param>
    public void SetSpread(FpSpread spread)
    {
      // The given spread is used directly, not copied. Conversion later changes its header styles
      // and spans.
      _spread = spread;
      _pagedColumns.Clear();
      _pagedRows.Clear();
      _selectedSheet = 0;
    }

    /// <summary>
    /// The Range index of Sheets in the Spread File
    /// </summary>
    public int SheetCount
    {
      get
      {
        if (_spread == null)
        {
          throw new Exception("Spread 7.0 Object Has Not Been Initalized");
        }

        return _spread.Sheets.Count;
      }
    }

    /// <summary>
    /// The Selected Sheet Index
    /// </summary>
    public int SelectedSheet
    {
      set
      {
        if (_spread == null)
        {
          throw new Exception("Spread 7.0 Object Has Not Been Initalized");
        }

        if (value >= _spread.Sheets.Count)
        {
          throw new IndexOutOfRangeException("Selected Sheet Index Must Be Less Than Number Of Sheets");
        }

        if (value < 0)
        {
          throw new IndexOutOfRangeException("Selected Sheet Index Must Greater Than Zero");
        }

        // Paging is cleared only when the index actually changes, so setting the same sheet keeps
        // computed regions.
        if (_selectedSheet != value)
        {
          _pagedColumns.Clear();
          _pagedRows.Clear();
        }

        _selectedSheet = value;
      }
      get
      {
        return _selectedSheet;
      }
    }

    /// <summary>
    /// (Private) SheetView for the selected sheet
    /// </summary>
    private SheetView Sheet
    {
      get
      {
        return _spread.Sheets[_selectedSheet];
      }
    }

    /// <summary>
    /// Calculates Paging Breaks on the Internal Spread Object's Currently Selected Sheet
    /// </summary>
    /// <remarks>
    /// This method calculates paging for use with Convert - If Paging has already been
    /// calculated for the currently selected sheet, it will not be recalcuated using
    /// this particular method.
    /// 
    /// Choosing another sheet on the Spread Object, via the SelectedSheet property
    /// will cause the method to recalculate the paging when this method is called.
    /// </remarks>
    /// <param name="options">Paging Options</param>
    /// <returns>HTMLConvertResult object with if calculation was successful</returns>
    public HTMLConvertResult BuildPageIndexes(SpreadPagingOptions options)
    {
      try
      {
        if (_spread == null)
        {
          return new HTMLConvertResult(new Exception("Spread 7.0 Object has not been initalized"));
        }
        
        if (options == null)
        {
          return new HTMLConvertResult(new Exception("No Options Passed In"));
        }

        // The minimum of 2 rows and 2 columns per page is enforced only when sheet page breaks are
        // honoured.
        if (options.IgnorePageBreaks == false)
        {
          if (options.ColumnBreak <= 1 || options.RowBreak <= 1)
          {
            return new HTMLConvertResult(new Exception("Row and Column Page Breaks must be greater than 1"));
          }
        }

        // Bounds are compared with RowCount and ColumnCount using greater than, so a value equal
        // to the count is accepted.
        if (options.StartRow > Sheet.RowCount)
        {
          return new HTMLConvertResult(new Exception("Starting Row Is Greater Than Number Of Rows In Sheet"));
        }

        if (options.StartColumn > Sheet.ColumnCount)
        {
          return new HTMLConvertResult(new Exception("Starting Column Is Greater Than Number Of Columns In Sheet"));
        }

        if (options.EndRow > Sheet.RowCount)
        {
          return new HTMLConvertResult(new Exception("Ending Row Is Greater Than Number Of Rows In Sheet"));
        }

        if (options.EndColumn > Sheet.ColumnCount)
        {
          return new HTMLConvertResult(new Exception("Ending Column Is Greater Than Number Of Columns In Sheet"));
        }

        if (options.StartRow > options.EndRow)
        {
          return new HTMLConvertResult(new Exception("Starting Row Is Greater Than Ending Row"));
        }

        if (options.StartColumn > options.EndColumn)
        {
          return new HTMLConvertResult(new Exception("Starting Column Is Greater Than Ending Column"));
        }

        // Earlier regions are discarded here, so regions from different sheets or options are
        // never mixed.
        _pagedColumns.Clear();
        _pagedRows.Clear();

        // Each page break found closes a region from the previous break to this row. Regions
        // longer than RowBreak are split further by visible row count.
        if (options.IgnorePageBreaks == false)
        {
          int lastPageBreak = options.StartRow;
          bool pageBreakFound = false;
          int i = 0;

          for (i = options.StartRow; i <= options.EndRow; i++)
          {
            if (Sheet.GetRowPageBreak(i))
            {
              BuildPageRowBreak(lastPageBreak, i, options.RowBreak);
              lastPageBreak = i;
              pageBreakFound = true;
            }
          }

          // With no page breaks in range, the whole range is paged by row count only.
          if ((pageBreakFound == false) || (lastPageBreak < options.EndRow))
          {
            BuildPageRowBreak(lastPageBreak, options.EndRow, options.RowBreak);
          }

          lastPageBreak = options.StartColumn;
          pageBreakFound = false;
          int j = 0;

          for (j = options.StartColumn; j <= options.EndColumn; j++)
          {
            if (Sheet.GetColumnPageBreak(j))
            {
              BuildPageColumnBreak(lastPageBreak, j, options.ColumnBreak);
              lastPageBreak = j;
              pageBreakFound = true;
            }
          }

          if ((pageBreakFound == false) || (lastPageBreak < options.EndColumn))
          {
            BuildPageColumnBreak(lastPageBreak, options.EndColumn, options.ColumnBreak);
          }
        }
        else
        {
          BuildPageRowBreak(options.StartRow, options.EndRow, options.RowBreak);
          BuildPageColumnBreak(options.StartColumn, options.EndColumn, options.ColumnBreak);
        }

        return new HTMLConvertResult();
      }
      catch (Exception ex)
      {
        return new HTMLConvertResult(ex);
      }
    }

    /// <summary>
    /// Internal method for building row breaks
    /// </summary>
    /// <remarks>
    /// This method adds page break regions to
    /// the list of already computed regions
    /// </remarks>
    /// <param name="startRow">Start Row</param>
    /// <param name="endRow">End Row</param>
    /// <param name="maxRows">Max Rows</param>
    private void BuildPageRowBreak(int startRow, int endRow, int maxRows)
    {
      // Start and End are inclusive indexes. A range shorter than maxRows by index difference
      // becomes one region without counting visibility.
      if (endRow - startRow < maxRows)
      {
        _pagedRows.Add(new SpreadPagedRegion(startRow, endRow));
      }
      else
      {
        int currentRow = 0;
        bool resetArea = false;
        int x = startRow;

        for (int j = startRow; j <= endRow; j++)
        {
          // Hidden rows do not count toward maxRows, so a page holds maxRows visible rows plus any
          // hidden rows between them.
          if (Sheet.GetRowVisible(j))
          {
            if (resetArea)
            {
              resetArea = false;
              x = j;
              currentRow = 0;
            }

            currentRow++;

            // When the count reaches maxRows the region ends at this row, and the next visible row
            // starts a new region.
            if (currentRow >= maxRows)
            {
              _pagedRows.Add(new SpreadPagedRegion(x, j));
              resetArea = true;
            }
          }
        }

        if ((currentRow > 0) && (resetArea == false))
        {
          _pagedRows.Add(new SpreadPagedRegion(x, endRow));
        }
      }
    }

    /// <summary>
    /// Internal method for building Column breaks
    /// </summary>
    /// <remarks>
    /// This method adds page break regions to
    /// the list of already computed regions
    /// </remarks>
    /// <param name="startCol">Start Column</param>
    /// <param name="endCol">End Column</param>
    /// <param name="maxCols">Max Columns</param>
    private void BuildPageColumnBreak(int startCol, int endCol, int maxCols)
    {
      if (endCol - startCol < maxCols)
      {
        _pagedColumns.Add(new SpreadPagedRegion(startCol, endCol));
      }
      else
      {
        int currentCol = 0;
        bool resetArea = false;
        int x = startCol;

        for (int j = startCol; j <= endCol; j++)
        {
          // Hidden columns do not count toward maxCols, so a page holds maxCols visible columns
          // plus any hidden columns between them.
          if (Sheet.GetColumnVisible(j))
          {
            if (resetArea)
            {
              resetArea = false;
              x = j;
              currentCol = 0;
            }

            currentCol++;

            if (currentCol >= maxCols)
            {
              _pagedColumns.Add(new SpreadPagedRegion(x, j));
              resetArea = true;
            }
          }
        }

        if ((currentCol > 0) && (resetArea == false))
        {
          _pagedColumns.Add(new SpreadPagedRegion(x, endCol));
        }
      }
    }

    /// <summary>
    /// Converts the Sheet to HTML using the last calculated Paging
    /// </summary>
    /// <param name="options">HTML Conversion Options</param>
    /// <param name="pageRow">Paged Table Row</param>
    /// <param name="pageColumn">Paged Table Column</param>
    /// <returns>A HTMLConvertResult Object, with containing the results of the operation</returns>
    public HTMLConvertResult Convert(SpreadToHTMLOptions options, int pageRow, int pageColumn)
    {
      try
      {
        // Paging must be built with BuildPageIndexes before this overload is used.
        if ((_pagedRows.Count == 0) || (_pagedColumns.Count == 0))
        {
          return new HTMLConvertResult(new Exception("Pages have not been built yet"));
        }

        // The page is the region of rows and the region of columns with these indexes.
        SpreadPagedRegion rows = (SpreadPagedRegion)_pagedRows[pageRow];
        SpreadPagedRegion columns = (SpreadPagedRegion)_pagedColumns[pageColumn];
        return SpreadToHTML.Convert(Sheet, options, rows.Start, columns.Start, rows.End, columns.End);
      }
      catch (Exception ex)
      {
        return new HTMLConvertResult(ex);
      }
    }

    /// <summary>
    /// Converts the selected sheet of the internal FpSpread Object to a HTML Document/Table
    /// </summary>
    /// <param name="options">HTML Conversion Options</param>
    /// <returns>A HTMLConvertResult Object, with containing the results of the operation</returns>
    public HTMLConvertResult Convert(SpreadToHTMLOptions options)
    {
      if (_spread == null)
      {
        return new HTMLConvertResult(new Exception("Interal Spread Object has not been set - Use OpenFile or SetSpread to initialize"));
      }

      // The index is checked again here because SetSpread and OpenFile can change the number of
      // sheets after it was chosen.
      if ((_selectedSheet < 0) || (_selectedSheet >= _spread.Sheets.Count))
      {
        return new HTMLConvertResult(new Exception("Selected Sheet Index Must Be Greater Than 0 And Less Than " + _spread.Sheets.Count));
      }

      return Convert(_spread.Sheets[_selectedSheet], options);
    }

    /// <summary>
    /// Converts a SheetView to a HTML Document/Table
    /// </summary>
    /// <param name="sheet">The SheetView of the FpSpread to Convert</param>
    /// <param name="options">HTML Conversion Options</param>
    /// <returns>A HTMLConvertResult Object, with containing the results of the operation</returns>
    public static HTMLConvertResult Convert(SheetView sheet, SpreadToHTMLOptions options)
    {
      try
      {
        // The range always starts at row 0 and column 0 and ends at the last row and column
        // holding data, so trailing empty formatted cells are left out.
        return SpreadToHTML.Convert(sheet, options, 0, 0, sheet.GetLastNonEmptyRow(NonEmptyItemFlag.Data), sheet.GetLastNonEmptyColumn(NonEmptyItemFlag.Data));
      }
      catch (Exception ex)
      {
        return new HTMLConvertResult(ex);
      }
    }

    /// <summary>
    /// Converts a SheetView to a HTML Document/Table
    /// </summary>
    /// <param name="sheet">The SheetView of the FpSpread to Convert</param>
    /// <param name="options">HTML Conversion Options</param>
    /// <param name="startRow">Converted Rows Start Row</param>
    /// <param name="startColumn">Converted Rows Start Column</param>
    /// <param name="endRow">Converted Rows End Row</param>
    /// <param name="endColumn">Converted Rows End Column</param>
    /// <returns>A HTMLConvertResult Object, with containing the results of the operation</returns>
    public static HTMLConvertResult Convert(SheetView sheet, SpreadToHTMLOptions options, int startRow, int startColumn, int endRow, int endColumn)
    {
      try
      {
        // An endRow or endColumn of -1 means "to the last row or column of the sheet". This is how
        // the sheet-only overload behaves when GetLastNonEmptyRow or GetLastNonEmptyColumn returns
        // -1.
        return SpreadToHTML.InternalConvert(sheet, options, startRow, (endRow == -1) ? sheet.RowCount - 1 : endRow, startColumn, (endColumn == -1) ? sheet.ColumnCount - 1 : endColumn);
      }
      catch (Exception ex)
      {
        return new HTMLConvertResult(ex);
      }
    }

    /// <summary>
    /// Internal method for converting a SheetView/FpSpread
    /// to a HTML string
    /// </summary>
    /// <param name="sheet">The SheetView of the FpSpread to Convert</param>
    /// <param name="options">HTML Conversion Options</param>
    /// <param name="startRow">Converted Rows Start Row</param>
    /// <param name="startColumn">Converted Rows Start Column</param>
    /// <param name="endRow">Converted Rows End Row</param>
    /// <param name="endColumn">Converted Rows End Column</param>
    /// <returns>A HTMLConvertResult Object, with containing the results of the operation</returns>
    private static HTMLConvertResult InternalConvert(SheetView sheet, SpreadToHTMLOptions options, int startRow, int endRow, int startColumn, int endColumn)
    {
      HTMLConvertResult convertResults = null;
      long startTicks = DateTime.Now.Ticks;
      float width = 1;
      float height = 1;

      try
      {
        startTicks = DateTime.Now.Ticks;

        if (sheet == null)
        {
          convertResults = new HTMLConvertResult(new Exception("Sheet object has not been initalized"));
        }
        else if (options == null)
        {
          convertResults = new HTMLConvertResult(new Exception("Converting Options have not been initalized"));
        }
        else if ((startRow > sheet.RowCount) || (startRow < 0))
        {
          convertResults = new HTMLConvertResult(new Exception("Start Row Is Out Of Bounds"));
        }
        else if ((startColumn > sheet.ColumnCount) || (startColumn < 0))
        {
          convertResults = new HTMLConvertResult(new Exception("Start Column Is Out Of Bounds"));
        }
        else if ((endRow > sheet.RowCount) || (endRow < 0))
        {
          convertResults = new HTMLConvertResult(new Exception("End Row Is Out Of Bounds"));
        }
        else if ((endColumn > sheet.ColumnCount) || (endColumn < 0))
        {
          convertResults = new HTMLConvertResult(new Exception("End Column Is Out Of Bounds"));
        }
        else if (startRow > endRow)
        {
          convertResults = new HTMLConvertResult(new Exception("Start Row Is Greater Than End Row"));
        }
        else if (startColumn > endColumn)
        {
          convertResults = new HTMLConvertResult(new Exception("Start Column Is Greater Than End Column"));
        }
        else
        {
          // A hidden Form supplies a Graphics object, so MeasureString can size cell text in
          // screen pixels when deciding automatic spans.
          Form parentForm = new Form();
          Graphics graphics = parentForm.CreateGraphics();
          // SetupSheet changes the caller's sheet in place. It recolours the header cells and can
          // add span cells. Those changes stay on the sheet after conversion and appear in later
          // conversions.
          SetupSheet(sheet, startRow, startColumn, endRow, endColumn, options, graphics);

          Hashtable styles = new Hashtable();
          StringBuilder HTMLBuilder = new StringBuilder();
          width = 1;
          height = 1;

          // The table's total width and height are unknown until every column and row has been
          // emitted. Placeholders are written now and replaced at the end.
          HTMLBuilder.Append("<table border=0 align=" + HTMLHelper.ToString(options.HorizontalAlignment) + " valign=" + HTMLHelper.ToString(options.VerticalAlignment) + " cellpadding=0 cellspacing=0 width=" + PLACEHOLDER_TOTALWIDTH + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " height=" + PLACEHOLDER_TOTALHEIGHT + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + ">\r\n");

          if ((sheet.RowHeaderVisible) && (options.ShowRowHeaders))
          {
            for (int k = 0; k < sheet.RowHeaderColumnCount; k++)
            {
              HTMLBuilder.Append("\t<col width=" + sheet.RowHeader.Columns[k].Width + "px/>\r\n");
              // Each visible column adds its width plus one pixel, and width starts at 1. For
              // example, columns of 100 and 80 pixels give 1 + 101 + 81 = 183.
              width += sheet.RowHeader.Columns[k].Width;
              width++;
            }
          }

          for (int l = startColumn; l <= endColumn; l++)
          {
            if (sheet.GetColumnVisible(l))
            {
              HTMLBuilder.Append("\t<col width=" + sheet.GetColumnWidth(l) + "px/>\r\n");
              width += sheet.GetColumnWidth(l);
              width++;
            }
          }

          if ((sheet.ColumnHeaderVisible) && (options.ShowColumnHeaders))
          {
            for (int i1 = 0; i1 < sheet.ColumnHeaderRowCount; i1++)
            {
              HTMLBuilder.Append("\t<tr height=" + sheet.ColumnHeader.Rows[i1].Height + "px>\r\n");
              // Height adds only the row heights, with no per-row extra pixel, starting from 1.
              height += sheet.ColumnHeader.Rows[i1].Height;

              if ((sheet.RowHeaderVisible) && (options.ShowRowHeaders))
              {
                for (int k = 0; k < sheet.RowHeaderColumnCount; k++)
                {
                  // When both headers are shown, the corner cells come from ColumnHeader.Cells
                  // at the row-header column index. They are rendered without first-row or
                  // first-column borders.
                  RenderHeader(sheet, i1, k, options, true, true, HTMLBuilder, styles, graphics, (i1 == 0) ? true : false, (k == 0) ? true : false, endRow, endColumn);
                }
              }

              for (int l = startColumn; l <= endColumn; l++)
              {
                if (sheet.GetColumnVisible(l))
                {
                  // A data column header gets the first-column flag only when no row header column
                  // sits to its left.
                  RenderHeader(sheet, i1, l, options, false, true, HTMLBuilder, styles, graphics, (i1 == 0) ? true : false, (((sheet.RowHeaderVisible) && (options.ShowRowHeaders)) || (l != startColumn)) ? false : true, endRow, endColumn);
                }
              }

              HTMLBuilder.Append("\t</tr>\r\n");
            }
          }

          for (int i2 = startRow; i2 <= endRow; i2++)
          {
            if (sheet.GetRowVisible(i2))
            {
              if (options.DebugMode == true)
              {
                HTMLBuilder.Append("\t<!-- Row Number " + (i2 + 1) + " -->\r\n");
              }

              HTMLBuilder.Append("\t<tr height=" + sheet.GetRowHeight(i2) + "px>\r\n");
              height += sheet.GetRowHeight(i2);

              if ((sheet.RowHeaderVisible) && (options.ShowRowHeaders))
              {
                for (int k = 0; k < sheet.RowHeaderColumnCount; k++)
                {
                  // A row header cell is flagged as first row only on the first data row, and only
                  // when no column header row is above it.
                  RenderHeader(sheet, i2, k, options, true, false, HTMLBuilder, styles, graphics, ((!sheet.ColumnHeaderVisible) || (!options.ShowColumnHeaders)) && (i2 == startRow), (k == 0) ? true : false, endRow, endColumn);
                }
              }

              for (int l = startColumn; l <= endColumn; l++)
              {
                if (sheet.GetColumnVisible(l))
                {
                  // The isFirstRow and isFirstColumn flags decide whether left and top borders are
                  // written. Only the table's outer edge gets them, because inner edges come from
                  // the neighbour's right and bottom borders.
                  RenderCell(sheet, i2, l, options, HTMLBuilder, styles, graphics, (i2 == startRow) ? true : false, (l == startColumn) ? true : false, endRow, endColumn);
                }
              }

              HTMLBuilder.Append("\t</tr>\r\n");
            }
          }

          graphics = null;
          parentForm.Dispose();
          parentForm = null;
          HTMLBuilder.Append("</table>\r\n");

          // The style block is built last and put in front of the table, because classes are only
          // collected while cells are rendered.
          string HTMLResults = SpreadToHTML.BuildStyles(styles) + HTMLBuilder.ToString();
          // Both placeholders must be replaced on the combined string. The style block never
          // contains them, so the order of the two Replace calls does not matter.
          HTMLResults = HTMLResults.Replace(SpreadToHTML.PLACEHOLDER_TOTALHEIGHT, "" + height);
          HTMLResults = HTMLResults.Replace(SpreadToHTML.PLACEHOLDER_TOTALWIDTH, "" + width);
          // One tick is added so the reported duration is never zero, even when the clock has not
          // advanced.
          convertResults = new HTMLConvertResult(HTMLResults, DateTime.Now.Ticks - startTicks + 1, startRow, startColumn, ((endRow - startRow) + 1), ((endColumn - startColumn) + 1));
        }
      }
      catch (Exception ex)
      {
        convertResults = new HTMLConvertResult(ex);
      }

      return convertResults;
    }

    /// <summary>
    /// Converts a Spread Header to a HTML Table Cell
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="row">Header's Row</param>
    /// <param name="column">Header's Column</param>
    /// <param name="options">Convertion Options</param>
    /// <param name="isRowHeader">True is the converted section is a Row Header</param>
    /// <param name="isColumnHeader">True if the converted section is a Column Header</param>
    /// <param name="HTMLBuilder">StringBuilder with the converted HTML code</param>
    /// <param name="styles">Hashtable of style names and CSS classes</param>
    /// <param name="graphics">Graphics object for calulating cell spans.</param>
    /// <param name="isFirstRow">True if the cell is the first row in the table.</param>
    /// <param name="isFirstColumn">True if the cell is the first column in the table.</param>
    /// <param name="endRow">Last Row converted in the Table.</param>
    /// <param name="endColumn">Last Column converted in the Table.</param>
    private static void RenderHeader(SheetView sheet, int row, int column, SpreadToHTMLOptions options, bool isRowHeader, bool isColumnHeader, StringBuilder HTMLBuilder, Hashtable styles, Graphics graphics, bool isFirstRow, bool isFirstColumn, int endRow, int endColumn)
    {
      if (isColumnHeader == true)
      {
        if (isRowHeader == true)
        {
          RenderCell(sheet, sheet.ColumnHeader.Cells[row, column], new CellRange(row, column, 1, 1), HTMLBuilder, styles, options, graphics, false, false, endRow, endColumn, sheet.ColumnHeader.Cells[row, column].Text, sheet.ColumnHeader.Cells[row, column].Value, true);
        }
        else if ((sheet.ColumnHeader.AutoTextIndex == row) || ((sheet.ColumnHeader.AutoTextIndex == -1) && (row == (sheet.ColumnHeaderRowCount - 1))))
        {
          RenderCell(sheet, sheet.ColumnHeader.Cells[row, column], new CellRange(row, column, 1, 1), HTMLBuilder, styles, options, graphics, false, false, endRow, endColumn, sheet.ColumnHeader.Columns[column].Label, 0, true);
        }
        else
        {
          RenderCell(sheet, sheet.ColumnHeader.Cells[row, column], new CellRange(row, column, 1, 1), HTMLBuilder, styles, options, graphics, isFirstRow, isFirstColumn, endRow, endColumn, sheet.ColumnHeader.Cells[row, column].Text, sheet.ColumnHeader.Cells[row, column].Value, true);
        }
      }
      else
      {
        // The same rule applies to row headers: AutoTextIndex picks the label column, and -1 means
        // the last row header column.
        if ((sheet.RowHeader.AutoTextIndex == column) || ((sheet.RowHeader.AutoTextIndex == -1) && (column == (sheet.RowHeaderColumnCount - 1))))
        {
          RenderCell(sheet, sheet.RowHeader.Cells[row, column], new CellRange(row, column, 1, 1), HTMLBuilder, styles, options, graphics, false, false, endRow, endColumn, sheet.RowHeader.Rows[row].Label, 0, true);
        }
        else
        {
          RenderCell(sheet, sheet.RowHeader.Cells[row, column], new CellRange(row, column, 1, 1), HTMLBuilder, styles, options, graphics, false, false, endRow, endColumn, sheet.RowHeader.Cells[row, column].Text, sheet.RowHeader.Cells[row, column].Value, true);
        }
      }
    }

    /// <summary>
    /// Adds/Finds a unique style to the Hashtable of styles
    /// </summary>
    /// <remarks>
    /// Utilized to eliminate duplicate CSS style classes. Converts the style into a short name or
    /// returns the short name of the style as placed in the Hashtable. These style names can then
    /// be referenced as a class attribute for different table cells.
    /// </remarks>
    /// <param name="styles">Hashtable holding all the style names and CSS classes</param>
    /// <param name="style">CSS style</param>
    /// <returns>A short style name that can be put into a class attribute</returns>
    private static string AddStyle(Hashtable styles, string style)
    {
      if (!styles.ContainsKey(style))
      {
        // Keys are the full CSS text and values are short class names: s0, s1 and so on, by order
        // of first use. Identical cell styles therefore share one class.
        styles.Add(style, "s" + styles.Count);
      }

      return (string)styles[style];
    }

    /// <summary>
    /// Builds the CSS style class list
    /// </summary>
    /// <param name="styles">Hashtable holding all the style names and CSS classes</param>
    /// <returns>Contatenated string of all style names and CSS classes</returns>
    private static string BuildStyles(Hashtable styles)
    {
      StringBuilder styleString = new StringBuilder();
      styleString.Append("<style TYPE=\"text/css\">\r\n");
      styleString.Append("<!--\r\n");

      IEnumerator keys = styles.Keys.GetEnumerator();

      while (keys.MoveNext())
      {
        // Hashtable order is not insertion order, so classes can appear in any order. This is
        // harmless because each class is referenced only by name.
        styleString.Append("." + styles[keys.Current].ToString() + "{" + keys.Current.ToString() + "}\r\n");
      }

      styleString.Append("-->\r\n");
      styleString.Append("</style>\r\n");

      return styleString.ToString();
    }

    /// <summary>
    /// Converts a Spread Cell to a HTML Table Cell
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="row">Cell's Row</param>
    /// <param name="column">Cell's Column</param>
    /// <param name="options">Convertion Options</param>
    /// <param name="HTMLBuilder">StringBuilder with the converted HTML code</param>
    /// <param name="styles">Hashtable of style names and CSS classes</param>
    /// <param name="graphics">Graphics object for calulating cell spans.</param>
    /// <param name="isFirstRow">True if the cell is the first row in the table.</param>
    /// <param name="isFirstColumn">True if the cell is the first column in the table.</param>
    /// <param name="endRow">Last Row converted in the Table.</param>
    /// <param name="endColumn">Last Column converted in the Table.</param>
    private static void RenderCell(SheetView sheet, int row, int column, SpreadToHTMLOptions options, StringBuilder HTMLBuilder, Hashtable styles, Graphics graphics, bool isFirstRow, bool isFirstColumn, int endRow, int endColumn)
    {
      // A cell covered by a span is emitted only from the span's anchor cell. Other covered cells
      // produce no td, because the anchor's rowspan and colspan already fill their space.
      CellRange cellRange = sheet.GetSpanCell(row, column);

      if (cellRange == null)
      {
        RenderCell(sheet, sheet.Cells[row, column], new CellRange(row, column, 1, 1), HTMLBuilder, styles, options, graphics, isFirstRow, isFirstColumn, endRow, endColumn);
      }
      else
      {
        CellRange inRange = cellRange;
        bool newRow = isFirstRow;
        bool newColumn = isFirstColumn;

        // This cell is inside a span but is not its anchor. On the first rendered row or column
        // the span started before the page, so it is cut to begin here. Otherwise nothing would be
        // emitted for that area.
        if ((cellRange.Column != column) || (cellRange.Row != row))
        {
          if (isFirstColumn || isFirstRow)
          {
            int inRow = inRange.Row;
            int inColumn = inRange.Column;
            int rowCount = inRange.RowCount;
            int columnCount = inRange.ColumnCount;

            if (isFirstColumn)
            {
              inColumn = column;
              newColumn = true;
              // For example, a span anchored at column 2 with 4 columns, met at first column 4,
              // becomes column 4 with 4 - (4 - 2) = 2 columns.
              columnCount -= column - inRange.Column;
            }

            if (isFirstRow)
            {
              inRow = row;
              newRow = true;
              rowCount -= row - inRange.Row;
            }

            inRange = new CellRange(inRow, inColumn, rowCount, columnCount);
          }
        }

        if ((inRange.Column == column) && (inRange.Row == row))
        {
          // This cuts a span that runs past the last converted row or column. For example, a span
          // at row 8 with 5 rows and endRow 10 becomes 10 - 8 + 1 = 3 rows.
          if (((inRange.RowCount + inRange.Row) > endRow) || ((inRange.ColumnCount + inRange.Column) > endColumn))
          {
            int newRowCount = inRange.RowCount;
            int newColumnCount = inRange.ColumnCount;

            if ((inRange.RowCount + inRange.Row) > endRow)
            {
              newRowCount = endRow - inRange.Row + 1;
            }

            if ((inRange.ColumnCount + inRange.Column) > endColumn)
            {
              newColumnCount = endColumn - inRange.Column + 1;
            }

            inRange = new CellRange(inRange.Row, inRange.Column, newRowCount, newColumnCount);
          }

          // The span reaching this point has its anchor at the current cell, so exactly one td is
          // written for the whole range.
          RenderCell(sheet, sheet.Cells[row, column], inRange, HTMLBuilder, styles, options, graphics, newRow, newColumn, endRow, endColumn);
        }
      }
    }

    /// <summary>
    /// Prepares the sheet before conversion to HTML
    /// </summary>
    /// <param name="sheet">Sheet to prepare</param>
    /// <param name="startRow">Converted Rows Start Row</param>
    /// <param name="startColumn">Converted Rows Start Column</param>
    /// <param name="endRow">Converted Rows End Row</param>
    /// <param name="endColumn">Converted Rows End Column</param>
    /// <param name="options">Convertion Options</param>
    /// <param name="graphics">Graphics object for calulating cell spans.</param>
    private static void SetupSheet(SheetView sheet, int startRow, int startColumn, int endRow, int endColumn, SpreadToHTMLOptions options, Graphics graphics)
    {
      // Corner header cells, where row header columns meet column header rows, always get the
      // standard header look, whatever their earlier colour.
      if (sheet.ColumnHeaderVisible || sheet.RowHeaderVisible)
      {
        for (int j = 0; j < sheet.RowHeaderColumnCount; j++)
        {
          for (int k = 0; k < sheet.ColumnHeaderRowCount; k++)
          {
            sheet.RowHeader.Cells[k, j].BackColor = Color.FromArgb(236, 233, 216);
            sheet.RowHeader.Cells[k, j].ForeColor = Color.Black;
            sheet.RowHeader.Cells[k, j].Font = sheet.DefaultStyle.Font;
            sheet.RowHeader.Cells[k, j].VerticalAlignment = CellVerticalAlignment.Center;
            sheet.RowHeader.Cells[k, j].HorizontalAlignment = CellHorizontalAlignment.Center;
            sheet.RowHeader.Cells[k, j].Border = new ComplexBorder(new ComplexBorderSide(SpreadToHTML.HeaderBorderTopAndLeft, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderTopAndLeft, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderRightAndBottom, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderRightAndBottom, 1, DashStyle.Solid));
          }
        }
      }

      if (sheet.RowHeaderVisible)
      {
        for (int i = startRow; i <= endRow; i++)
        {
          for (int j = 0; j < sheet.RowHeaderColumnCount; j++)
          {
            // Only header cells without an explicit back colour get the default header style, so
            // custom header colouring is kept.
            if (sheet.RowHeader.Cells[i, j].BackColor == Color.Empty)
            {
              sheet.RowHeader.Cells[i, j].BackColor = Color.FromArgb(236, 233, 216);
              sheet.RowHeader.Cells[i, j].ForeColor = Color.Black;
              sheet.RowHeader.Cells[i, j].Font = sheet.DefaultStyle.Font;
              sheet.RowHeader.Cells[i, j].VerticalAlignment = CellVerticalAlignment.Center;
              sheet.RowHeader.Cells[i, j].HorizontalAlignment = CellHorizontalAlignment.Center;
              sheet.RowHeader.Cells[i, j].Border = new ComplexBorder(new ComplexBorderSide(SpreadToHTML.HeaderBorderTopAndLeft, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderTopAndLeft, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderRightAndBottom, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderRightAndBottom, 1, DashStyle.Solid));
            }
          }
        }
      }

      if (sheet.ColumnHeaderVisible)
      {
        for (int i = startColumn; i <= endColumn; i++)
        {
          for (int j = 0; j < sheet.ColumnHeaderRowCount; j++)
          {
            if (sheet.ColumnHeader.Cells[j, i].BackColor == Color.Empty)
            {
              sheet.ColumnHeader.Cells[j, i].BackColor = Color.FromArgb(236, 233, 216);
              sheet.ColumnHeader.Cells[j, i].ForeColor = Color.Black;
              sheet.ColumnHeader.Cells[j, i].Font = sheet.DefaultStyle.Font;
              sheet.ColumnHeader.Cells[j, i].VerticalAlignment = CellVerticalAlignment.Center;
              sheet.ColumnHeader.Cells[j, i].HorizontalAlignment = CellHorizontalAlignment.Center;
              sheet.ColumnHeader.Cells[j, i].Border = new ComplexBorder(new ComplexBorderSide(SpreadToHTML.HeaderBorderTopAndLeft, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderTopAndLeft, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderRightAndBottom, 1, DashStyle.Solid), new ComplexBorderSide(SpreadToHTML.HeaderBorderRightAndBottom, 1, DashStyle.Solid));
            }
          }
        }
      }

      // Automatic merging spreads over-long text into empty neighbouring cells by adding real span
      // cells to the sheet before rendering.
      if (options.AutoMergeOptions == SpreadToHTMLAutoMergeOptions.MergeCells)
      {
        Font font = null;
        Cell cell = null;
        CellRange range = null;
        CellRange range1 = null;

        for (int topIndex = startRow; topIndex <= endRow; topIndex++)
        {
          for (int atIndex = startColumn; atIndex <= endColumn; atIndex++)
          {
            cell = sheet.Cells[topIndex, atIndex];

            if (cell.Text.Length > 0)
            {
              font = cell.Font;
              HTMLHorizontalAlignments horizontalAlignment = SpreadToHTML.GetHorizontalAlignmentFor(sheet, cell, cell.Value);

              if (font == null)
              {
                font = sheet.DefaultStyle.Font;
              }

              // Text is measured with the cell font, or the sheet's default font when the cell has
              // none. This measured width is what gets compared with the column width.
              SizeF textSize = graphics.MeasureString(cell.Text, font);

              if (textSize.Width > sheet.GetColumnWidth(atIndex))
              {
                range = sheet.GetSpanCell(topIndex, atIndex);

                if (range == null)
                {
                  range = new CellRange(topIndex, atIndex, 1, 1);
                  bool foundSpan = false;
                  int wholeWidth = SpreadToHTML.FindColumnWidth(sheet, range);
                  int offset = 1;

                  // Right-aligned text grows the span to the left and other text grows it to the
                  // right, matching the side a spreadsheet overflows into.
                  if (horizontalAlignment == HTMLHorizontalAlignments.Right)
                  {
                    offset = -1;
                  }

                  // Columns are added one at a time until the text fits within the spanned width
                  // plus AUTOSPAN_WIDTH_FUDGE pixels. Growth stops at the first non-empty or
                  // already spanned neighbour, or at the sheet edge.
                  while (textSize.Width > (wholeWidth + SpreadToHTML.AUTOSPAN_WIDTH_FUDGE))
                  {
                    // Only a neighbour with empty text may be absorbed, so no visible cell content
                    // is hidden by the new span.
                    int nextColumn = (offset == -1) ? range.Column - 1 : range.Column + range.ColumnCount;

                    if ((nextColumn < sheet.ColumnCount) && (nextColumn >= 0) && (sheet.Cells[range.Row, nextColumn].Text.Length == 0))
                    {
                      range1 = sheet.GetSpanCell(range.Row, nextColumn);
                      if (range1 == null)
                      {
                        if (offset == -1)
                        {
                          range = new CellRange(range.Row, range.Column - 1, range.RowCount, range.ColumnCount + 1);
                        }
                        else
                        {
                          range = new CellRange(range.Row, range.Column, range.RowCount, range.ColumnCount + 1);
                        }
                        foundSpan = true;
                        wholeWidth = SpreadToHTML.FindColumnWidth(sheet, range);
                      }
                      else
                      {
                        break;
                      }
                    }
                    else
                    {
                      break;
                    }
                  }

                  if (foundSpan)
                  {
                    if (offset == -1)
                    {
                      // When the span grows to the left, the anchor moves to the leftmost column.
                      // The cell's content and style are copied there, since a span shows its
                      // anchor cell.
                      sheet.CopyRange(topIndex, atIndex, range.Row, range.Column, 1, 1, false);
                    }
                    else if ((sheet.Cells[range.Row, range.Column].Border != null) && (sheet.Cells[range.Row + range.RowCount - 1, range.Column + range.ColumnCount - 1].Border != null))
                    {
                      if ((sheet.Cells[range.Row, range.Column].Border.GetType() == typeof(ComplexBorder)) && (sheet.Cells[range.Row + range.RowCount - 1, range.Column + range.ColumnCount - 1].Border.GetType() == typeof(ComplexBorder)))
                      {
                        ComplexBorder leftBorder = (ComplexBorder)sheet.Cells[range.Row, range.Column].Border;
                        ComplexBorder rightBorder = (ComplexBorder)sheet.Cells[range.Row + range.RowCount - 1, range.Column + range.ColumnCount - 1].Border;
                        // The spanned anchor takes the right border of the last absorbed cell.
                        // This keeps the visible right edge where the original row of cells ended.
                        sheet.Cells[range.Row, range.Column].Border = new ComplexBorder(leftBorder.Left, leftBorder.Top, rightBorder.Right, leftBorder.Bottom);
                      }
                    }

                    // A span is added only when at least one neighbour was absorbed. Text that
                    // still does not fit after that is left as is.
                    sheet.AddSpanCell(range.Row, range.Column, range.RowCount, range.ColumnCount);
                  }
                }
              }
            }
          }
        }
      }
    }

    private static HTMLHorizontalAlignments GetHorizontalAlignmentFor(SheetView sheet, Cell cell, object value)
    {
      HTMLHorizontalAlignments horizontalAlignment = HTMLHorizontalAlignments.Left;

      // Only General alignment depends on cell type and value. Explicit Left, Center and Right map
      // directly, and any other value falls back to left to right.
      switch (cell.HorizontalAlignment)
      {
        case CellHorizontalAlignment.General:
          {
            ICellType cellType = cell.CellType;

            if (cellType == null)
            {
              cellType = sheet.DefaultStyle.CellType;
            }

            if (cellType == null)
            {
              horizontalAlignment = HTMLHorizontalAlignments.Left;
            }
            else if (cellType.GetType() == typeof(TextCellType))
            {
              horizontalAlignment = HTMLHorizontalAlignments.Left;
            }
            else if (cellType.GetType() == typeof(NumberCellType))
            {
              horizontalAlignment = HTMLHorizontalAlignments.Right;
            }
            else if (cellType.GetType() == typeof(CurrencyCellType))
            {
              horizontalAlignment = HTMLHorizontalAlignments.Right;
            }
            else if (cellType.GetType() == typeof(GeneralCellType))
            {
              // For a GeneralCellType, error results and double, decimal and short values align
              // right like numbers. Every other value type aligns left.
              if ((value.GetType() == typeof(CalcError)) || (value.GetType() == typeof(double)) || (value.GetType() == typeof(decimal)) || (value.GetType() == typeof(short)))
              {
                horizontalAlignment = HTMLHorizontalAlignments.Right;
              }
              else
              {
                horizontalAlignment = HTMLHorizontalAlignments.Left;
              }
            }
            break;
          }
        case CellHorizontalAlignment.Center:
          {
            horizontalAlignment = HTMLHorizontalAlignments.Center;
            break;
          }
        case CellHorizontalAlignment.Left:
          {
            horizontalAlignment = HTMLHorizontalAlignments.Left;
            break;
          }
        case CellHorizontalAlignment.Right:
          {
            horizontalAlignment = HTMLHorizontalAlignments.Right;
            break;
          }
      }
      return horizontalAlignment;
    }

    /// <summary>
    /// Converts a Spread Cell to a HTML Table Cell
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="cell">Cell to Convert</param>
    /// <param name="inRange">Range inwhich the Cell Spans, if any</param>
    /// <param name="options">Convertion Options</param>
    /// <param name="HTMLBuilder">StringBuilder with the converted HTML code</param>
    /// <param name="styles">Hashtable of style names and CSS classes</param>
    /// <param name="graphics">Graphics object for calulating cell spans.</param>
    /// <param name="isFirstRow">True if the cell is the first row in the table.</param>
    /// <param name="isFirstColumn">True if the cell is the first column in the table.</param>
    /// <param name="endRow">Last Row converted in the Table.</param>
    /// <param name="endColumn">Last Column converted in the Table.</param>
    private static void RenderCell(SheetView sheet, Cell cell, CellRange inRange, StringBuilder HTMLBuilder, Hashtable styles, SpreadToHTMLOptions options, Graphics graphics, bool isFirstRow, bool isFirstColumn, int endRow, int endColumn)
    {
      RenderCell(sheet, cell, inRange, HTMLBuilder, styles, options, graphics, isFirstRow, isFirstColumn, endRow, endColumn, cell.Text, cell.Value, false);
    }

    /// <summary>
    /// Converts a Spread Cell to a HTML Table Cell showing the given text
    /// </summary>
    /// <remarks>
    /// The table cell spans the range's rows and columns. Its alignment, colours, font and
    /// borders become one CSS class; headers take their own border, other cells the sheet's.
    /// </remarks>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="cell">Spread Cell (or Header Cell) to convert</param>
    /// <param name="inRange">Range the HTML Table Cell covers</param>
    /// <param name="HTMLBuilder">StringBuilder with the converted HTML code</param>
    /// <param name="styles">Hashtable of style names and CSS classes</param>
    /// <param name="options">Convertion Options</param>
    /// <param name="graphics">Graphics object for calulating cell spans.</param>
    /// <param name="isFirstRow">True if the cell is the first row in the table.</param>
    /// <param name="isFirstColumn">True if the cell is the first column in the table.</param>
    /// <param name="endRow">Last Row converted in the Table.</param>
    /// <param name="endColumn">Last Column converted in the Table.</param>
    /// <param name="text">Text to show in the cell</param>
    /// <param name="value">Value the alignment is worked out from</param>
    /// <param name="isHeader">True if the cell is a Row or Column Header cell</param>
    private static void RenderCell(SheetView sheet, Cell cell, CellRange inRange, StringBuilder HTMLBuilder, Hashtable styles, SpreadToHTMLOptions options, Graphics graphics, bool isFirstRow, bool isFirstColumn, int endRow, int endColumn, string text, object value, bool isHeader)
    {
      HTMLBuilder.Append("\t\t<td");

      if (inRange.RowCount > 1)
      {
        HTMLBuilder.Append(" rowspan=" + inRange.RowCount);
      }

      if (inRange.ColumnCount > 1)
      {
        HTMLBuilder.Append(" colspan=" + inRange.ColumnCount);
      }

      if (value != null)
      {
        HTMLBuilder.Append(" align=\"" + HTMLHelper.ToString(SpreadToHTML.GetHorizontalAlignmentFor(sheet, cell, value)) + "\"");
      }

      switch (cell.VerticalAlignment)
      {
        case CellVerticalAlignment.Top:
          {
            HTMLBuilder.Append(" valign=\"" + HTMLHelper.ToString(HTMLVerticalAlignments.Top) + "\"");
            break;
          }
        case CellVerticalAlignment.Center:
          {
            HTMLBuilder.Append(" valign=\"" + HTMLHelper.ToString(HTMLVerticalAlignments.Center) + "\"");
            break;
          }
        case CellVerticalAlignment.Bottom:
          {
            HTMLBuilder.Append(" valign=\"" + HTMLHelper.ToString(HTMLVerticalAlignments.Bottom) + "\"");
            break;
          }
      }

      StringBuilder cssStyle = new StringBuilder();

      if (!cell.BackColor.IsEmpty)
      {
        cssStyle.Append("background-color:" + HTMLHelper.ToString(cell.BackColor) + ";");
      }

      Font font = (cell.Font != null) ? cell.Font : sheet.DefaultStyle.Font;

      if (font != null)
      {
        cssStyle.Append(HTMLHelper.GetHTMLFont(font));
      }

      cssStyle.Append("color:" + HTMLHelper.ToString(cell.ForeColor.IsEmpty ? sheet.DefaultStyle.ForeColor : cell.ForeColor) + ";");

      if (isHeader)
      {
        if (cell.Border is ComplexBorder)
        {
          SpreadToHTML.RenderHeaderBorder(cell, cssStyle);
        }
      }
      else
      {
        SpreadToHTML.RenderBorder(sheet, inRange.Row, inRange.Column, cssStyle, isFirstRow, isFirstColumn);
      }

      HTMLBuilder.Append(" CLASS=\"" + SpreadToHTML.AddStyle(styles, cssStyle.ToString()) + "\"");
      HTMLBuilder.Append(">");
      // The text is escaped so markup characters in it show as text; an empty cell keeps its
      // size with a non-breaking space.
      HTMLBuilder.Append((text == null || text.Length == 0) ? "&nbsp;" : HTMLHelper.MakeHTMLSafe(text));
      HTMLBuilder.Append("</td>\r\n");
    }

    /// <summary>
    /// Finds the width of the Columns inwhich a range spans
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="range">Range to Examine</param>
    /// <returns>An integer with the sum of all the columns of a range in pixels</returns>
    private static int FindColumnWidth(SheetView sheet, CellRange range)
    {
      int fullWidth = 0;

      // This is the sum of the spanned column widths. For example, a range at column 3 with 2
      // columns of 60 and 40 pixels gives 100.
      for (int index = 0; index < range.ColumnCount; index++)
      {
        fullWidth += sheet.GetColumnWidth(range.Column + index);
      }

      return fullWidth;
    }

    /// <summary>
    /// Gets a HTML Table Cell's border description for a specified location
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="row">Cell's Row</param>
    /// <param name="column">Cell's Column</param>
    /// <param name="border">Cell's Actual Border Object</param>
    /// <param name="location">Border Location (BorderLocations.Left = Left,BorderLocations.Right = Right,BorderLocations.Top = Top,BorderLocations.Bottom = Bottom)</param>
    /// <returns>A partial border HTML CSS description that can be concat with other descriptions</returns>
    private static string GetBorderDetails(SheetView sheet, int row, int column, IBorder border, HTMLBorderLocations location)
    {
      if (border == null)
      {
        // When a cell has no border, its right and bottom edges use the neighbour's left and top
        // borders. The sheet's last column or row falls back to the grid line.
        if ((location == HTMLBorderLocations.Right) && (column < sheet.ColumnCount - 1))
        {
          return SpreadToHTML.GetBorderDetails(sheet, row, column + 1, sheet.Cells[row, column + 1].Border, HTMLBorderLocations.Left);
        }
        else if ((location == HTMLBorderLocations.Bottom) && (row < sheet.RowCount - 1))
        {
          return SpreadToHTML.GetBorderDetails(sheet, row + 1, column, sheet.Cells[row + 1, column].Border, HTMLBorderLocations.Top);
        }
        else
        {
          // The horizontal grid line colour is used for every side, vertical ones included. An
          // empty colour gives a zero-width border.
          Color gridLineColor = sheet.HorizontalGridLine.Color;

          if (gridLineColor.IsEmpty == false)
          {
            return ":" + 1 + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(sheet.HorizontalGridLine.Color) + ";";
          }
          else
          {
            return ":" + "0px;";
          }
        }
      }
      else if (border.GetType() == typeof(ComplexBorder))
      {
        return SpreadToHTML.GetBorderDetails(sheet, row, column, (ComplexBorder)border, location);
      }
      else
      {
        return "";
      }
    }

    /// <summary>
    /// Gets a HTML Table Cell's border description for a specified location
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="row">Cell's Row</param>
    /// <param name="column">Cell's Column</param>
    /// <param name="border">Cell's Actual Border Object</param>
    /// <param name="location">Border Location (BorderLocations.Left = Left,BorderLocations.Right = Right,BorderLocations.Top = Top,BorderLocations.Bottom = Bottom)</param>
    /// <returns>A partial border HTML CSS description that can be concat with other descriptions</returns>
    private static string GetBorderDetails(SheetView sheet, int row, int column, ComplexBorder border, HTMLBorderLocations location)
    {
      string styleString = "";

      switch (location)
      {
        case HTMLBorderLocations.Left:
          {
            // A left side with style None is drawn as a grid line when the sheet has a grid line
            // colour. Otherwise its own width, style and colour are written.
            if (border.Left.Style == ComplexBorderSideStyle.None)
            {
              Color gridLineColor = sheet.HorizontalGridLine.Color;

              if (gridLineColor.IsEmpty == false)
              {
                styleString = ":" + 1 + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(sheet.HorizontalGridLine.Color) + ";";
              }
              else
              {
                styleString = ":" + border.Left.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Left.Style)) + " " + HTMLHelper.ToString(border.Left.Color) + ";";
              }
            }
            else
            {
              styleString = ":" + border.Left.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Left.Style)) + " " + HTMLHelper.ToString(border.Left.Color) + ";";
            }

            break;
          }
        case HTMLBorderLocations.Bottom:
          {
            // An empty bottom side uses the top border of the cell below. This is needed because
            // top borders are only written for the table's first row.
            if (((border.Bottom.Width == 0) || (border.Bottom.Style == ComplexBorderSideStyle.None)) && (row < sheet.RowCount - 1))
            {
              styleString = SpreadToHTML.GetBorderDetails(sheet, row + 1, column, sheet.Cells[row + 1, column].Border, HTMLBorderLocations.Top);
            }
            else if ((border.Bottom.Width == 0) || (border.Bottom.Style == ComplexBorderSideStyle.None))
            {
              styleString = ":" + "0px;";
            }
            else
            {
              styleString = ":" + border.Bottom.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Bottom.Style)) + " " + HTMLHelper.ToString(border.Bottom.Color) + ";";
            }

            break;
          }
        case HTMLBorderLocations.Right:
          {
            // An empty right side uses the left border of the cell to the right, for the same
            // reason: left borders are written only for the first column.
            if (((border.Right.Width == 0) || (border.Right.Style == ComplexBorderSideStyle.None)) && (column < sheet.ColumnCount - 1))
            {
              styleString = SpreadToHTML.GetBorderDetails(sheet, row, column + 1, sheet.Cells[row, column + 1].Border, HTMLBorderLocations.Left);
            }
            else if ((border.Right.Width == 0) || (border.Right.Style == ComplexBorderSideStyle.None))
            {
              styleString = ":" + "0px;";
            }
            else
            {
              styleString = ":" + border.Right.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Right.Style)) + " " + HTMLHelper.ToString(border.Right.Color) + ";";
            }
            break;
          }
        case HTMLBorderLocations.Top:
          {
            if (border.Top.Style == ComplexBorderSideStyle.None)
            {
              Color gridLineColor = sheet.HorizontalGridLine.Color;

              if (gridLineColor.IsEmpty == false)
              {
                styleString = ":" + 1 + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(HTMLBorderStyles.Solid) + " " + HTMLHelper.ToString(sheet.HorizontalGridLine.Color) + ";";
              }
              else
              {
                styleString = ":" + border.Top.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Top.Style)) + " " + HTMLHelper.ToString(border.Top.Color) + ";";
              }
            }
            else
            {
              styleString = ":" + border.Top.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Top.Style)) + " " + HTMLHelper.ToString(border.Top.Color) + ";";
            }
            break;
          }
      }

      return styleString;
    }

    /// <summary>
    /// Converts a Spread ComplexBorderSideStyle to a Controlled HTML Table Border Style
    /// </summary>
    /// <param name="style">Spread ComplexBorderSideStyle to Convert</param>
    /// <returns>Controlled HTMLBorderStyles BorderStyles enumeration</returns>
    private static HTMLBorderStyles GetBorderStyle(ComplexBorderSideStyle style)
    {
      // CSS has fewer border styles than Spread. Dash-like, embossed and single-edge styles become
      // dashed, and any style not listed becomes solid.
      switch (style)
      {
        case ComplexBorderSideStyle.None:
          {
            return HTMLBorderStyles.None;
          }
        case ComplexBorderSideStyle.DashDot:
        case ComplexBorderSideStyle.DashDotDot:
        case ComplexBorderSideStyle.HorizontalEmboss:
        case ComplexBorderSideStyle.HorizontalGroove:
        case ComplexBorderSideStyle.HorizontalRaise:
        case ComplexBorderSideStyle.MediumBottomOnly:
        case ComplexBorderSideStyle.MediumTopOnly:
          {
            return HTMLBorderStyles.Dashed;
          }
        case ComplexBorderSideStyle.Dot:
          {
            return HTMLBorderStyles.Dotted;
          }
        case ComplexBorderSideStyle.ThinMedium:
          {
            return HTMLBorderStyles.Double;
          }
        case ComplexBorderSideStyle.MonoEmboss:
        case ComplexBorderSideStyle.MonoGroove:
        case ComplexBorderSideStyle.MonoRaise:
          {
            return HTMLBorderStyles.Solid;
          }
        default:
          {
            return HTMLBorderStyles.Solid;
          }
      }
    }

    /// <summary>
    /// Renders the BorderDetails for a spread cell
    /// </summary>
    /// <param name="sheet">FpSpread's SheetView</param>
    /// <param name="row">Cell's Row</param>
    /// <param name="column">Cell's Column</param>
    /// <param name="styles">Hashtable of style names and CSS classes</param>
    /// <param name="isFirstRow">True if the cell is the first row in the table.</param>
    /// <param name="isFirstColumn">True if the cell is the first column in the table.</param>
    private static void RenderBorder(SheetView sheet, int row, int column, StringBuilder styles, bool isFirstRow, bool isFirstColumn)
    {
      // Left and top borders are written only on the outer edge. Inner edges come from the
      // neighbouring cell's right and bottom border, so no edge is drawn twice.
      if (isFirstColumn == true)
      {
        styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Left) + SpreadToHTML.GetBorderDetails(sheet, row, column, sheet.Cells[row, column].Border, HTMLBorderLocations.Left));
      }

      if (isFirstRow == true)
      {
        styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Top) + SpreadToHTML.GetBorderDetails(sheet, row, column, sheet.Cells[row, column].Border, HTMLBorderLocations.Top));
      }

      styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + SpreadToHTML.GetBorderDetails(sheet, row, column, sheet.Cells[row, column].Border, HTMLBorderLocations.Right));
      styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + SpreadToHTML.GetBorderDetails(sheet, row, column, sheet.Cells[row, column].Border, HTMLBorderLocations.Bottom));
    }

    /// <summary>
    /// Renders the BorderDetails for a Header
    /// </summary>
    /// <remarks>
    /// Utilized for consistent styling of Headers without the need of
    /// expensive lookups
    /// </remarks>
    /// <param name="cell">Header's Cell Object</param>
    /// <param name="styles">HTML Table CSS Style String</param>
    private static void RenderHeaderBorder(Cell cell, StringBuilder styles)
    {
      // The cast relies on header cells carrying a ComplexBorder. SetupSheet assigns one to header
      // cells that had no back colour.
      ComplexBorder border = (ComplexBorder)cell.Border;
      styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Left) + ":" + border.Left.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Left.Style)) + " " + HTMLHelper.ToString(border.Left.Color) + ";");
      styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Bottom) + ":" + border.Bottom.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Bottom.Style)) + " " + HTMLHelper.ToString(border.Bottom.Color) + ";");
      styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Right) + ":" + border.Right.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Right.Style)) + " " + HTMLHelper.ToString(border.Right.Color) + ";");
      styles.Append(HTMLHelper.ToString(HTMLBorderLocations.Top) + ":" + border.Top.Width + HTMLHelper.ToString(HTMLSizeUnits.Pixels) + " " + HTMLHelper.ToString(SpreadToHTML.GetBorderStyle(border.Top.Style)) + " " + HTMLHelper.ToString(border.Top.Color) + ";");
    }

    private static void RenderColumn(Column column, FarPoint.Win.Spread.StyleInfo defaultStyle, StringBuilder HTMLBuilder, Hashtable styles)
    {
      HTMLBuilder.Append("\t\t<td ");
      // Left alignment writes no align attribute and relies on the HTML default. General is
      // treated as centred for column labels.
      switch (column.HorizontalAlignment)
      {
        case CellHorizontalAlignment.General:
        case CellHorizontalAlignment.Center:
          {
            HTMLBuilder.Append("align=\"" + HTMLHelper.ToString(HTMLHorizontalAlignments.Center) + "\"");
            break;
          }
        case CellHorizontalAlignment.Right:
          {
            HTMLBuilder.Append("align=\"" + HTMLHelper.ToString(HTMLHorizontalAlignments.Right) + "\"");
            break;
          }
      }
      switch (column.VerticalAlignment)
      {
        case CellVerticalAlignment.Bottom:
          {
            HTMLBuilder.Append("valign=\"" + HTMLHelper.ToString(HTMLVerticalAlignments.Bottom) + "\"");
            break;
          }
        case CellVerticalAlignment.Center:
          {
            HTMLBuilder.Append("valign=\"" + HTMLHelper.ToString(HTMLVerticalAlignments.Center) + "\"");
            break;
          }
      }

      StringBuilder cssStyle = new StringBuilder();
      cssStyle.Append("background-color:" + HTMLHelper.ToString(column.BackColor) + ";");

      if (column.Font != null)
      {
        cssStyle.Append(HTMLHelper.GetHTMLFont(column.Font));
      }

      // Text colour comes from the sheet's default style, not the column.
      cssStyle.Append("color:" + HTMLHelper.ToString(defaultStyle.ForeColor) + ";");

      HTMLBuilder.Append(" CLASS=\"" + SpreadToHTML.AddStyle(styles, cssStyle.ToString()) + "\"");
      HTMLBuilder.Append(">");
      // The label is escaped before output so markup characters in it show as text.
      HTMLBuilder.Append(HTMLHelper.MakeHTMLSafe(column.Label));
      HTMLBuilder.Append("</td>\r\n");
    }
  }
}
