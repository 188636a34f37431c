/*
 * Builds an AthenaWorkbook from an Excel workbook that XLWorkbook reads from a file or a byte
 * array. It copies sheets, named ranges, cell values, formulas, images, row and column layout, and
 * cell styles. Each static FromFile or FromData method constructs an importer and returns its
 * Workbook. The constructor creates the empty AthenaWorkbook and calls Load, which fills _XLReader
 * and runs LoadSheets. LoadSheets calls the copy steps in a fixed order, and PreLoadSheets must
 * come first because every later step skips any source sheet it did not add. Log entries reach a
 * logger only when a non-null one was supplied at construction.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Agora.ReportDesk.Documents.Excel;
using Agora.Common.XLSharp;
using Agora.Athena;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;
using Agora.Athena.Formatting;
using Agora.Athena.Options;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Logging;

namespace Agora.ReportDesk.Documents.Excel.Publishing
{
    /// <summary>
    /// Sheet selection for an import. PreLoadSheets imports every sheet while SelectedSheets is
    /// empty; otherwise it imports the visible sheets named here plus every hidden or very hidden
    /// sheet.
    /// </summary>
    public class ExcelImportOptions
    {
        /// <summary>
        /// Returns the list itself, so callers select sheets by adding names to it. Names are
        /// matched with List.Contains, which compares exactly, including case.
        /// </summary>
        public List<string> SelectedSheets
        {
            get { return _selectedSheets; }
        }

        private List<string> _selectedSheets = new List<string> { };
    }

	public class ExcelAthenaImporter
	{		
		/// <summary>
		/// Divisor that turns an XL column Width into the Athena column Size, truncated to int; for
		/// example, a width of 2920 gives (int)(2920 / 36.5) = 80.
		/// </summary>
		private const float ExcelColumnWidthsToPixels = 36.5f;

		/// <summary>
		/// Target workbook, created in the constructor before Load runs and handed back through
		/// Workbook.
		/// </summary>
		private AthenaWorkbook _workbook;
		/// <summary>
		/// Source workbook, set by Load and read by every copy step that follows.
		/// </summary>
		private XLWorkbook _XLReader;

		internal AthenaWorkbook Workbook
		{
			get { return _workbook; }
		}
		
		/// <summary>
		/// Passes the logger through to the constructor; when logger is null, AddLog discards every
		/// entry.
		/// </summary>
		public static AthenaWorkbook FromFile(string filename, string SQSUsername, string SQSPassword, AthenaLogger logger)
		{
			return new ExcelAthenaImporter(filename, SQSUsername, SQSPassword, logger).Workbook;
		}

		/// <summary>
		/// Imports with a null logger, so no import warnings or formula errors are recorded.
		/// </summary>
		public static AthenaWorkbook FromFile(string filename, string SQSUsername, string SQSPassword)
		{
			return FromFile(filename, SQSUsername, SQSPassword, null);
		}

		/// <summary>
		/// The only overload that takes import options. It uses a constructor without a logger, so
		/// nothing is logged on this path.
		/// </summary>
		public static AthenaWorkbook FromData(byte[] data, ExcelImportOptions importOptions, string SQSUsername, string SQSPassword)
		{
			return new ExcelAthenaImporter(data, SQSUsername, SQSPassword, importOptions).Workbook;
		}

		public static AthenaWorkbook FromData(byte[] data, string SQSUsername, string SQSPassword, AthenaLogger logger)
		{
			return new ExcelAthenaImporter(data, SQSUsername, SQSPassword, logger).Workbook;
		}

		public static AthenaWorkbook FromData(byte[] data, string SQSUsername, string SQSPassword)
		{
			return FromData(data, SQSUsername, SQSPassword, null);
		}

		private ExcelAthenaImporter(string filename, string SQSUsername, string SQSPassword)
		{
			_workbook = new AthenaWorkbook(SQSUsername, SQSPassword);
			Load(filename, new ExcelImportOptions());
		}

		/// <summary>
		/// Logger and flag are set before Load, because the copy steps that Load triggers call
		/// AddLog.
		/// </summary>
		private ExcelAthenaImporter(string filename, string SQSUsername, string SQSPassword, AthenaLogger logger)
		{
			_logger = logger;
			_logging = logger != null;

			_workbook = new AthenaWorkbook(SQSUsername, SQSPassword);
			Load(filename, new ExcelImportOptions());
		}

		private ExcelAthenaImporter(byte[] data, string SQSUsername, string SQSPassword)
		{
			_workbook = new AthenaWorkbook(SQSUsername, SQSPassword);
			Load(data, new ExcelImportOptions());
		}

        /// <summary>
        /// Uses the caller's options, so the sheet selection reaches PreLoadSheets.
        /// </summary>
        private ExcelAthenaImporter(byte[] data, string SQSUsername, string SQSPassword, ExcelImportOptions importOptions)
        {
            _workbook = new AthenaWorkbook(SQSUsername, SQSPassword);
            Load(data, importOptions);
        }

		private ExcelAthenaImporter(byte[] data, string SQSUsername, string SQSPassword, AthenaLogger logger)
		{
			_logger = logger;
			_logging = logger != null;

			_workbook = new AthenaWorkbook(SQSUsername, SQSPassword);
			Load(data, new ExcelImportOptions());
		}

		/// <summary>
		/// Wraps the bytes in a MemoryStream and a BinaryReader for XLWorkbook.FromStream, asks it
		/// to populate all records, and then runs the copy steps.
		/// </summary>
		private void Load(byte[] data, ExcelImportOptions importOptions)
		{
			_XLReader = XLWorkbook.FromStream(new System.IO.BinaryReader(new System.IO.MemoryStream(data)), XLPopulateModes.AllRecords);
			LoadSheets(importOptions);
		}

        /// <summary>
        /// Same as the byte-array Load, except that XLWorkbook reads the named file directly.
        /// </summary>
        private void Load(string filename, ExcelImportOptions importOptions)
		{
			_XLReader = XLWorkbook.FromFile(filename, XLPopulateModes.AllRecords);
			LoadSheets(importOptions);
		}

        /// <summary>
        /// Rebuilds the style of each defined cell from the XL cell and stores the index that
        /// Styles.Find returns. Rows form the outer loop and columns the inner one. That row-major
        /// order matters: an anchor writes the styles of the merged cells to its right and below
        /// before the walk reaches them. Top and left borders are written onto the cell above or to
        /// the left, which has already been visited, so its own pass cannot overwrite them.
        /// </summary>
        private void LoadStyles()
        {
			// copy Excel styles into Athena styles.
			for (int i = 0; i < _XLReader.WorkSheets.Count; i++)
			{
				if (_workbook.ContainsSheet(_XLReader.WorkSheets[i].Name))
				{
					AthenaWorksheet sheet = _workbook.GetSheet(_XLReader.WorkSheets[i].Name);
                    
					for (int rowIndex = _XLReader.WorkSheets[i].FirstRow; rowIndex <= _XLReader.WorkSheets[i].LastRow; rowIndex++)
						for (int colIndex = _XLReader.WorkSheets[i].FirstColumn; colIndex <= _XLReader.WorkSheets[i].LastColumn; colIndex++)
						{
							XLCell xlCell = _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex);
							if (_XLReader.WorkSheets[i].IsCellDefined(rowIndex, colIndex))
							{
								// if font exists then check if AthenaFont exists in font manager.
								// If not add new AthenaFont to font manager and return the index.
                                AthenaFont fnt = new AthenaFont(
                                    xlCell.Font,
                                    xlCell.ForegroundColor);

                                // If cell is merged (but not anchor) use the format of the anchor cell
                                AthenaStyle style;
                                // A merged cell that is not the anchor starts from the style
                                // currently stored at its position. For a cell covered by an
                                // earlier anchor, that is the style written in the anchor's loop,
                                // which holds the remaining merge extent. Any other cell starts
                                // from a new style.
                                if((xlCell.SpanedColumns + xlCell.SpanedRows > 0) && (!xlCell.IsAnchor) && (sheet.IsCellDefined(rowIndex, colIndex)))
                                {
                                    style = Workbook.FormatManager.Styles[sheet.GetCellAt(rowIndex, colIndex).Style];
                                }
                                else
                                {
                                    style = new AthenaStyle();
                                }

								// These assignments overwrite the starting style, so for a covered
								// cell only the fields not set here, such as the merge counts,
								// carry over.
								style.BackgroundColor = xlCell.BackgroundColor;
								style.BorderBottom = ToAthenaBorder(xlCell.BorderBottom);
								style.BorderRight = ToAthenaBorder(xlCell.BorderRight);
								style.HorizontalAlignment = XLHorizontalAlignmentToAthenaAlignment(xlCell.HorizontalAlignment);
								style.VerticalAlignment = XLVerticalAlignmentToAthenaAlignment(xlCell.VerticalAlignment);
								style.Wrap = xlCell.WrapText;
								style.FontIndex = _workbook.FormatManager.Fonts.Find(fnt);
								style.Locked = xlCell.IsLocked;
								
								// Merge counts include the anchor itself. SpanedColumns 2 and
								// SpanedRows 1 give MergedColumns 3 and MergedRows 2, while a span
								// of 0 in one direction leaves that count at 0.
								if((xlCell.SpanedColumns + xlCell.SpanedRows > 0) && xlCell.IsAnchor)
								{
                                    style.MergedColumns = xlCell.SpanedColumns > 0 ? xlCell.SpanedColumns + 1 : 0;
                                    style.MergedRows = xlCell.SpanedRows > 0 ? xlCell.SpanedRows + 1 : 0;
                                    style.IsMerged = (style.MergedColumns > 0 || style.MergedRows > 0) ? true : false;
                                    
                                    // Every other cell of the block gets a fresh style holding
                                    // only the extent from that cell to the block's bottom-right
                                    // corner. Take an anchor at row 2, column 3 spanning 2 extra
                                    // columns and 1 extra row. Cell (2,4) gets MergedColumns
                                    // 3+2-4+1 = 2 and MergedRows 2+1-2+1 = 2, and cell (3,5) gets
                                    // 1 and 1. A direction with no span is left unset.
                                    for(int mCol = colIndex; mCol <= colIndex + xlCell.SpanedColumns; mCol++)
                                    {
                                        for(int mRow = rowIndex; mRow <= rowIndex + xlCell.SpanedRows; mRow++)
                                        {
                                            if(mCol != colIndex || mRow != rowIndex)
                                            {
                                                AthenaStyle mStyle = new AthenaStyle();
                                                if(xlCell.SpanedColumns > 0)
                                                    mStyle.MergedColumns = colIndex + xlCell.SpanedColumns - mCol + 1;
                                                if(xlCell.SpanedRows > 0)
                                                    mStyle.MergedRows = rowIndex + xlCell.SpanedRows - mRow + 1;

                                                sheet.SetStyleAt(mRow, mCol, _workbook.FormatManager.Styles.Find(mStyle));
                                            }
                                        }
                                    }
								}
                                else
                                {
                                    // Covered cells and unmerged cells both end with IsMerged
                                    // false, so only an anchor is flagged as merged.
                                    style.IsMerged = false;
                                }

								sheet.SetStyleAt(rowIndex, colIndex, _workbook.FormatManager.Styles.Find(style));

								// apply top and left borders by modifying previous coords
								if (rowIndex > 0 && xlCell.BorderTop != null && xlCell.BorderTop.LineStyle != XLBorderLineStyles.None)
								{
									style = Workbook.FormatManager.Styles[sheet.GetCellAt(rowIndex - 1, colIndex).Style];
									style.BorderBottom = ToAthenaBorder(xlCell.BorderTop);
									sheet.SetStyleAt(rowIndex - 1, colIndex, _workbook.FormatManager.Styles.Find(style));
								}
								if (colIndex > 0 && xlCell.BorderLeft != null && xlCell.BorderLeft.LineStyle != XLBorderLineStyles.None)
								{
									style = Workbook.FormatManager.Styles[sheet.GetCellAt(rowIndex, colIndex - 1).Style];
									style.BorderRight = ToAthenaBorder(xlCell.BorderLeft);
									sheet.SetStyleAt(rowIndex, colIndex - 1, _workbook.FormatManager.Styles.Find(style));
								}
							}
						}
				}
			}
		}

        private void LoadWorkbookOptions()
        { }

        /// <summary>
        /// Maps an XL border in two independent passes, one for the line pattern and one for the
        /// width. MediumDashed becomes Dash with Medium width, and SlantedDashDot becomes DashDot
        /// with Thin width. None, Thin and Hair all become a Solid Thin border. A line style
        /// missing from a switch leaves that field as the new AthenaBorder has it.
        /// </summary>
        private static AthenaBorder ToAthenaBorder(XLBorder border)
		{
			AthenaBorder ab = new AthenaBorder();

			switch (border.LineStyle)
			{
				case XLBorderLineStyles.DashDot:
				case XLBorderLineStyles.MediumDashDot:
				case XLBorderLineStyles.SlantedDashDot:
					ab.Style = AthenaBorderStyles.DashDot;
					break;
				case XLBorderLineStyles.DashDotDot:
				case XLBorderLineStyles.MediumDashDotDot:
					ab.Style = AthenaBorderStyles.DashDotDot;
					break;
				case XLBorderLineStyles.Dashed:
				case XLBorderLineStyles.MediumDashed:
					ab.Style = AthenaBorderStyles.Dash;
					break;
				case XLBorderLineStyles.Dotted:
					ab.Style = AthenaBorderStyles.Dot;
					break;
				case XLBorderLineStyles.Double:
					ab.Style = AthenaBorderStyles.Double;
					break;
				case XLBorderLineStyles.None:
				case XLBorderLineStyles.Thin:
				case XLBorderLineStyles.Medium:
				case XLBorderLineStyles.Thick:
				case XLBorderLineStyles.Hair:
					ab.Style = AthenaBorderStyles.Solid;
					break;
			}

			switch (border.LineStyle)
			{
				case XLBorderLineStyles.None:
				case XLBorderLineStyles.Thin:
				case XLBorderLineStyles.Dashed:
				case XLBorderLineStyles.Dotted:
				case XLBorderLineStyles.Double:
				case XLBorderLineStyles.Hair:
				case XLBorderLineStyles.DashDot:
				case XLBorderLineStyles.DashDotDot:
				case XLBorderLineStyles.SlantedDashDot:
					ab.Width = AthenaBorderWidths.Thin;
					break;
				case XLBorderLineStyles.Medium:
				case XLBorderLineStyles.MediumDashed:
				case XLBorderLineStyles.MediumDashDot:
				case XLBorderLineStyles.MediumDashDotDot:
					ab.Width = AthenaBorderWidths.Medium;
					break;
				case XLBorderLineStyles.Thick:
					ab.Width = AthenaBorderWidths.Thick;
					break;
			}

			// Only a None border that is exactly white is recoloured. A None border of any other
			// colour keeps its colour.
			if (border.LineStyle == XLBorderLineStyles.None && border.Colour == Color.White)
				ab.Color = Color.LightGray;//support for Excel 1.0 format
			else
				ab.Color = border.Colour;

			return ab;
        }

		/// <summary>
		/// Sheets must exist before names, values and formulas are written. Formulas and images
		/// follow LoadInValues, which sizes rows and columns and sets formats, and images are
		/// placed by pixel position against those sheets. Styles run last, over cells that are
		/// already populated.
		/// </summary>
		private void LoadSheets(ExcelImportOptions importOptions)
		{
			_workbook.AthenaOptions.UseExcelStyleNegPowers = true;
            PreLoadSheets(importOptions);
            LoadInNamedRanges();
            LoadInValues();
            LoadInFormulas();
            LoadInImages();
			LoadStyles();
            LoadWorkbookOptions();
		}

        /// <summary>
        /// Copies EMF, JPEG and PNG pictures from imported sheets into their Athena sheets. Each
        /// image's blip PIB is a 1-based index into the first global Escher record of type 0xF001.
        /// An image is skipped if its PIB is below 1, its index falls outside the container, its
        /// entry or data is missing, its blip type is unlisted, its byte range lies outside the
        /// record data, or it fails to decode.
        /// </summary>
        private void LoadInImages()
        {
            if (_XLReader.GlobalEscherData == null)
                return;

            Agora.Common.XLSharp.Read.Records.Escher.Global.EscherBStoreContainer bStoreContainer = null;

            for (int i = 0; i < _XLReader.GlobalEscherData.Count; i++)
                if ((int) _XLReader.GlobalEscherData[i].Type == 0xF001)
                {
                    bStoreContainer = _XLReader.GlobalEscherData[i] as Agora.Common.XLSharp.Read.Records.Escher.Global.EscherBStoreContainer;
                    break;
                }

            if (bStoreContainer == null)
                return;

            Agora.Common.XLSharp.Read.Records.Escher.Global.EscherBSERecord bse = null;
            int skipHeader = 0;
            bool compressed = false;
            for (int w = 0; w < _XLReader.WorkSheets.Count; w++)
            {
                if (_workbook.ContainsSheet(_XLReader.WorkSheets[w].Name))
                {
                    for (int i = 0; i < _XLReader.WorkSheets[w].Images.Count; i++)
                    {
                        long pib = _XLReader.WorkSheets[w].Images[i].Properties.Blip.PIB;
                        if (pib < 1)
                            continue;

                        try
                        {
                            // PIB 1 selects entry 0. An index outside the container throws, and
                            // the catches turn that into a skip of this image.
                            bse = bStoreContainer[_XLReader.WorkSheets[w].Images[i].Properties.Blip.PIB - 1] as Agora.Common.XLSharp.Read.Records.Escher.Global.EscherBSERecord;
                        }
                        catch (ArgumentOutOfRangeException) { continue; }
                        catch (IndexOutOfRangeException) { continue; }

                        if (bse == null || bse.Record == null || bse.Record.Data == null)
                            continue;

                        // All accepted types skip the same 0x3d header bytes before the picture
                        // data; any other blip type moves on to the next image.
                        switch (bse.WindowsBlipType)
                        {
                            case Agora.Common.XLSharp.Read.Records.Escher.Global.XLBlipTypes.EMF:
                                skipHeader = 0x3d;
                                compressed = false;
                                break;
                            case Agora.Common.XLSharp.Read.Records.Escher.Global.XLBlipTypes.Jpeg:
                                skipHeader = 0x3d;
                                compressed = false;
                                break;
                            case Agora.Common.XLSharp.Read.Records.Escher.Global.XLBlipTypes.Png:
                                skipHeader = 0x3d;
                                compressed = false;
                                break;
                            default:
                                continue;
                        }

                        // The picture is the Length - 0x3d bytes starting at Offset + 0x3d. The
                        // test requires a non-negative length, a non-negative Offset and an end
                        // inside the data. It compares the start with data length minus
                        // imageLength, rather than adding the two, so the sum cannot overflow.
                        long imageLength = (long)bse.Length - skipHeader;
                        long imageStart = (long)bse.Offset + skipHeader;
                        if (imageLength < 0 || imageStart < skipHeader || imageStart > bse.Record.Data.LongLength - imageLength)
                            continue;

                        byte[] imageData = new byte[imageLength];
                        Array.Copy(bse.Record.Data, imageStart, imageData, 0, imageLength);

						if (compressed)
						{
							Xceed.Compression.Formats.Licenser.LicenseKey = "XCEED-LICENSE-KEY-PLACEHOLDER";
							imageData = Xceed.Compression.Formats.ZLibCompressedStream.Decompress(imageData);
						}

                        try
                        {
                            // The anchor cell is found from the image's pixel X and Y on the
                            // target sheet, while Width and Height pass through unchanged. An
                            // exception while decoding or placing the image is written to the
                            // console, and that image is skipped.
                            Image image = Image.FromStream(new System.IO.MemoryStream(imageData));

                            AthenaImage ai = new AthenaImage(image, AthenaWorksheet.FindCellXCoordinateByPixel(_workbook.GetSheet(_XLReader.WorkSheets[w].Name), _XLReader.WorkSheets[w].Images[i].X), AthenaWorksheet.FindCellYCoordinateByPixel(_workbook.GetSheet(_XLReader.WorkSheets[w].Name), _XLReader.WorkSheets[w].Images[i].Y), _XLReader.WorkSheets[w].Images[i].Width, _XLReader.WorkSheets[w].Images[i].Height);
                            ai.BackgroundColor = _XLReader.WorkSheets[w].Images[i].Properties.Fill.BackgroundColour;

                            _workbook.GetSheet(_XLReader.WorkSheets[w].Name).AddImage(ai);
                        }
                        catch (Exception ex) { System.Console.WriteLine(ex.Message); continue; }
                    }
                }
            }
        }


        /// <summary>
        /// Turns each area of an XL named range into an AthenaNamedRange, giving one entry per area
        /// in the same order. Every area is resolved on the single sheet named by sheetName.
        /// </summary>
        private static AthenaNamedRange[] ToRanges(AthenaWorkbook workbook, XLNamedRange namedRange, string sheetName)
        {
            AthenaNamedRange[] ranges = new AthenaNamedRange[namedRange.Count];
            AthenaWorksheet sheet = workbook.GetSheet(sheetName);
            // move thru all named ranges and package them up.
            for (int nr = 0; nr < namedRange.Count; nr++)
            {
				bool isCol;
				bool isRow;

                int bottomRightRow = namedRange[nr].BottomRightRow;
				int bottomRightColumn = namedRange[nr].BottomRightColumn;

				// A bottom-right column of 255 sets isCol, and a bottom-right row of 65534 sets
				// isRow. Each such coordinate is replaced by 0 before the corner cell is fetched,
				// and in that case the sheet is not resized.
				isCol = bottomRightColumn == 255;
				isRow = bottomRightRow == 65534;

				if (isCol || isRow)
                {
                    if (isRow)
						bottomRightRow = 0;

					if (isCol)
						bottomRightColumn = 0;
                }
                else
                {
                    // To save memory, the worksheet is not automatically resized to the full Excel worksheet
                    // size. Unfortunately, Excel allows you to add NamedRanges to cells that do not
                    // at the time exist on the worksheet. Here we force the size of the sheet to the bottom
                    // right of the NamedRange. This is MUCH faster than adding each cell in the NamedRange.
                    sheet.EnsureSize(bottomRightRow + 1, bottomRightColumn + 1);
                }

                // Corner cells are fetched only after EnsureSize has run; for example, an area
                // ending at row 9, column 2 first asks for 10 rows and 3 columns.
                ranges[nr] = new AthenaNamedRange(sheet.GetCellAt(namedRange[nr].TopLeftRow, namedRange[nr].TopLeftColumn),
						sheet.GetCellAt(bottomRightRow, bottomRightColumn),
						isRow, isCol);
            }

            return ranges;
        }
		
        /// <summary>
        /// Adds workbook-level names to the workbook and sheet-level names to their own sheets.
        /// Anything tied to a sheet that PreLoadSheets did not import is skipped.
        /// </summary>
        private void LoadInNamedRanges()
        {
            // global NamedFranges
            for (int i = 0; i < _XLReader.NameRanges.Count; i++)
            {
                // A workbook-level name is kept only if it has at least one area and its first
                // area's SheetIndex points at an imported sheet. All its areas are then resolved
                // on that sheet.
                if ((_XLReader.NameRanges[i].Count > 0) && (_XLReader.NameRanges[i][0].SheetIndex >= 0) && (_XLReader.NameRanges[i][0].SheetIndex < _XLReader.WorkSheets.Count) && _workbook.ContainsSheet(_XLReader.WorkSheets[_XLReader.NameRanges[i][0].SheetIndex].Name) && (_XLReader.NameRanges[i][0].SheetIndex >= 0))
                    _workbook.AddNamedRange(_XLReader.NameRanges[i].Name, ToRanges(_workbook, _XLReader.NameRanges[i], _XLReader.WorkSheets[_XLReader.NameRanges[i][0].SheetIndex].Name));
            }

            for (int i = 0; i < _XLReader.WorkSheets.Count; i++)
            {
                if (_workbook.ContainsSheet(_XLReader.WorkSheets[i].Name))
                    if (_XLReader.WorkSheets[i].NamedRanges.Count > 0)
                    {
                        for (int nr = 0; nr < _XLReader.WorkSheets[i].NamedRanges.Count; nr++)
                        {
                            if (_XLReader.WorkSheets[i].NamedRanges.Count > 0)
                                _workbook.GetSheet(_XLReader.WorkSheets[i].Name).AddNamedRange(_XLReader.WorkSheets[i].NamedRanges[nr].Name, ToRanges(_workbook, _XLReader.WorkSheets[i].NamedRanges[nr], _XLReader.WorkSheets[i].Name));
                        }
                    }
            }
        }

        /// <summary>
        /// Stores each non-blank formula cell as "=" plus the XL formula text, together with the XL
        /// cell's cached Value; for example, SUM(A1:A3) becomes =SUM(A1:A3). It also copies a
        /// cell's data-validation ErrorMessage into XLBImportBuffer. Every defined cell left with
        /// an ErrorType other than None is logged as an error, whether or not it holds a formula.
        /// </summary>
        private void LoadInFormulas()
        {
            // copy formulas from Excel file to AthenaWorkbook
            for (int i = 0; i < _XLReader.WorkSheets.Count; i++)
            {
                if (_workbook.ContainsSheet(_XLReader.WorkSheets[i].Name))
                {
                    AthenaWorksheet sheet = _workbook.GetSheet(_XLReader.WorkSheets[i].Name);

                        #region Load Formulas
                    for (int rowIndex = _XLReader.WorkSheets[i].FirstRow; rowIndex <= _XLReader.WorkSheets[i].LastRow; rowIndex++)
                    {
                        for (int colIndex = _XLReader.WorkSheets[i].FirstColumn; colIndex <= _XLReader.WorkSheets[i].LastColumn; colIndex++)
                        {
                            if (_XLReader.WorkSheets[i].IsCellDefined(rowIndex, colIndex))
                            {
                                // DataValidationIndex selects the sheet's validation entry, and
                                // only that entry's ErrorMessage is kept.
                                if (_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).HasDataValidation)
                                {
                                    sheet.GetCellAt(rowIndex, colIndex).XLBImportBuffer = _XLReader.WorkSheets[i].DataValidations[_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).DataValidationIndex].ErrorMessage;
                                }
                                if (!_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).IsBlank && _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Formula.Length > 0)
                                {
                                    // When the Athena cell reports a Number type and the cached
                                    // value is a double in a date-formatted cell, the value is
                                    // passed as the DateTime from GetDoubleAsDate. That conversion
                                    // uses the workbook's 1904 setting, and an information entry
                                    // is logged. If anything on this path throws, the raw cached
                                    // value is stored instead.
                                    if (sheet.GetCellAt(rowIndex, colIndex).GetValueType() == Identities.Number)
                                    {
                                        try
                                        {
                                            if (ExcelFunctions.IsDateFormatted(_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).FormatString) && _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value.GetType() == typeof(double))
                                            {
                                                double doubleDate = (double)_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value;
                                                sheet.SetFormulaAt(rowIndex, colIndex, "=" + _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Formula, ExcelFunctions.GetDoubleAsDate(doubleDate, _XLReader.Settings.IsNineteenFour));
                                                AddLog(new AthenaCellErrorLog("Import Warning", "This Formala Cell Has Been Flaged As Using Dates. Serial Dates Are Not Support. Please Ensure Formula Is Valid", sheet.GetCellAt(rowIndex, colIndex), LoggingLevels.Information));
                                            }
                                            else
                                            {
                                                sheet.SetFormulaAt(rowIndex, colIndex, "=" + _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Formula, _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            sheet.SetFormulaAt(rowIndex, colIndex, "=" + _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Formula, _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value);
                                        }
                                    }
                                    else
                                    {
                                        sheet.SetFormulaAt(rowIndex, colIndex, "=" + _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Formula, _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value);
                                    }
                                }
                                if (sheet.GetCellAt(rowIndex, colIndex).ErrorType != ErrorType.None)
                                    AddLog(new AthenaCellErrorLog(sheet.GetCellAt(rowIndex, colIndex).ErrorMessage, "Error With Formula '" + sheet.GetCellAt(rowIndex, colIndex).Formula + "'", sheet.GetCellAt(rowIndex, colIndex), LoggingLevels.Error));
                            }
                        }
                    }
                        #endregion
                }
            }
        }

        /// <summary>
        /// True only when a constructor received a non-null logger. Constructors without a logger
        /// leave it false, so AddLog does nothing.
        /// </summary>
        private bool _logging;

        private void AddLog(AthenaLog log)
        {
            if (!_logging)
                return;

            _logger.Add(log);
        }

        /// <summary>
        /// Copies row and column layout and the constant cells of each imported sheet, plus the
        /// links and number formats of every defined cell. Formula text is left to LoadInFormulas,
        /// which runs next, but links and formats of formula cells are still set here.
        /// </summary>
        private void LoadInValues()
        {
            for (int i = 0; i < _XLReader.WorkSheets.Count; i++)
            {
                if (_workbook.ContainsSheet(_XLReader.WorkSheets[i].Name))
                {
                    AthenaWorksheet sheet = _workbook.GetSheet(_XLReader.WorkSheets[i].Name);

                    #region Rows/Columns
                    for (int rowIndex = _XLReader.WorkSheets[i].FirstRow; rowIndex <= _XLReader.WorkSheets[i].LastRow; rowIndex++)
                    {
                        sheet.GetRowAt(rowIndex).IsCollapsed = _XLReader.WorkSheets[i].GetRow(rowIndex).Collapsed;
                        sheet.GetRowAt(rowIndex).IsVisible = !_XLReader.WorkSheets[i].GetRow(rowIndex).IsHidden;
                        sheet.GetRowAt(rowIndex).Outline = (int)_XLReader.WorkSheets[i].GetRow(rowIndex).OutlineLevel;
                        // Row Size is the XL height divided by 15; a height of 300 gives 20.
                        sheet.GetRowAt(rowIndex).Size = _XLReader.WorkSheets[i].GetRow(rowIndex).Height / 15;

						
						for (int colIndex = _XLReader.WorkSheets[i].FirstColumn; colIndex <= _XLReader.WorkSheets[i].LastColumn; colIndex++)
						{
							// kinda bad in that it does it every row, but there really isn't a better way (unless hte column store isn't a bs loop)
							if (rowIndex == _XLReader.WorkSheets[i].FirstRow)
							{
								sheet.GetColumnAt(colIndex).IsCollapsed = _XLReader.WorkSheets[i].GetColumn(colIndex).IsCollapsed;
								sheet.GetColumnAt(colIndex).IsVisible = !_XLReader.WorkSheets[i].GetColumn(colIndex).IsHidden;
								sheet.GetColumnAt(colIndex).Outline = _XLReader.WorkSheets[i].GetColumn(colIndex).OutlineLevel;
								sheet.GetColumnAt(colIndex).Size = (int)(_XLReader.WorkSheets[i].GetColumn(colIndex).Width / ExcelColumnWidthsToPixels);	//hardcoded conversion from excel width into a pixel width
							}
					#endregion
                            if (_XLReader.WorkSheets[i].IsCellDefined(rowIndex, colIndex))
                            {
                                // Only non-blank cells without a formula are stored as constants,
                                // using the value's ToString() as text and the value itself.
                                if (!_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).IsBlank && _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Formula.Length == 0)
                                {
                                    sheet.SetFormulaAt(rowIndex, colIndex, _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value.ToString(), _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value);

                                    // A double in a date-formatted cell is stored again, as a
                                    // DateTime. A whole serial such as 45000 is shown with
                                    // ToShortDateString. One with a fraction, such as 45000.5,
                                    // uses the full ToString, which keeps the time. An information
                                    // entry is logged in both cases.
                                    if (_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value.GetType() == typeof(double) && ExcelFunctions.IsDateFormatted(_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).FormatString))
                                    {
                                        
                                        double doubleDate = (double)_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value;
                                        DateTime date = ExcelFunctions.GetDoubleAsDate(doubleDate, _XLReader.Settings.IsNineteenFour);
                                        if ((double)_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).Value % 1 == 0)
                                            sheet.SetFormulaAt(rowIndex, colIndex, date.ToShortDateString(), date);
                                        else
                                            sheet.SetFormulaAt(rowIndex, colIndex, date.ToString(), date);
                                        AddLog(new AthenaCellErrorLog("Import Warning", "This Cell Stored A Serial Date. Serial Dates Are Not Support. It Has Been Updated To Correct Date Object", sheet.GetCellAt(rowIndex, colIndex), LoggingLevels.Information));
                                    }
                                }
                                if (_XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).HasLink)
                                {
                                    sheet.SetLinkURLAt(rowIndex, colIndex, _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).LinkURL);
                                }

                                // Excel's "General" is Athena's empty format (the formatter would show the word).
                                string formatString = _XLReader.WorkSheets[i].GetCell(rowIndex, colIndex).FormatString;
                                // Every defined cell, blank or not, gets the format index that
                                // Formats.Find returns.
                                sheet.SetFormatAt(rowIndex, colIndex, _workbook.FormatManager.Formats.Find(formatString == "General" ? "" : formatString));
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Adds the Athena sheets that later steps look up by name, each sized one beyond the XL
        /// sheet's LastRow and LastColumn. A sheet is added when it is not Visible, when no sheets
        /// were selected, or when its name was selected. With SelectedSheets holding only Summary,
        /// a visible Data sheet is skipped, while a hidden Lookup sheet and Summary are both added.
        /// </summary>
        private void PreLoadSheets(ExcelImportOptions importOptions)
        {
            for (int i = 0; i < _XLReader.WorkSheets.Count; i++ )
            {
                if (_XLReader.WorkSheets[i].Settings.Visibility != XLVisibilityFlags.Visible || importOptions.SelectedSheets.Count == 0 || importOptions.SelectedSheets.Contains(_XLReader.WorkSheets[i].Name))
                {

                    AthenaWorksheet sheet = _workbook.AddSheet(_XLReader.WorkSheets[i].Name, _XLReader.WorkSheets[i].LastRow + 1, _XLReader.WorkSheets[i].LastColumn + 1);
                    // A visibility flag other than these three leaves the sheet's default mode in
                    // place.
                    switch (_XLReader.WorkSheets[i].Settings.Visibility)
                    {
                        case XLVisibilityFlags.Hidden:
                            sheet.Options.VisiblityMode = AthenaVisibiltyModes.Hidden;
                            break;
                        case XLVisibilityFlags.VeryHidden:
                            sheet.Options.VisiblityMode = AthenaVisibiltyModes.VeryHidden;
                            break;
                        case XLVisibilityFlags.Visible:
                            sheet.Options.VisiblityMode = AthenaVisibiltyModes.Visible;
                            break;
                    }
                }
            }
        }
		
		/// <summary>
		/// Centre and CenterAcrossSelection map to Center, Right to Far and Left to Near; every
		/// other horizontal value falls back to Auto.
		/// </summary>
		private AthenaAlignments XLHorizontalAlignmentToAthenaAlignment(XLHorizontalAlignments Alignment)
		{
			switch (Alignment)
			{
				case XLHorizontalAlignments.Centre:
				case XLHorizontalAlignments.CenterAcrossSelection:
					return AthenaAlignments.Center;
				case XLHorizontalAlignments.Right:
					return AthenaAlignments.Far;
				case XLHorizontalAlignments.Left:
					return AthenaAlignments.Near;
				default:
					return AthenaAlignments.Auto;
			}
		}

		/// <summary>
		/// Centre maps to Center, and Top and Justify map to Near; every other vertical value maps
		/// to Far.
		/// </summary>
		private AthenaAlignments XLVerticalAlignmentToAthenaAlignment(XLVerticalAlignments Alignment)
		{
			switch (Alignment)
			{
				case XLVerticalAlignments.Centre:
					return AthenaAlignments.Center;
				case XLVerticalAlignments.Top:
				case XLVerticalAlignments.Justify:
					return AthenaAlignments.Near;
				default:
					return AthenaAlignments.Far;
			}
		}

        /// <summary>
        /// Receives entries from AddLog, which reads it only while _logging is true.
        /// </summary>
        private AthenaLogger _logger;

	}
}
