// Stand-in for GemBox.ExcelLite's ExcelFile: loads Excel 97-2003 workbooks through NPOI (HSSF) and
// delimited text files into the worksheet model.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace GemBox.ExcelLite
{
    public class ExcelFile
    {
        private ExcelWorksheetCollection _worksheets = new ExcelWorksheetCollection();

        public ExcelWorksheetCollection Worksheets { get { return _worksheets; } }

        public void LoadXls(string fileName)
        {
            LoadXls(fileName, XlsOptions.None);
        }

        /// <summary>
        /// The options argument is ignored in this stub, so PreserveAll loads exactly as None does,
        /// while in GemBox.ExcelLite the options choose which file data outside its own model is
        /// preserved.
        /// </summary>
        public void LoadXls(string fileName, XlsOptions options)
        {
            _worksheets.Clear();
            HSSFWorkbook book;
            using (FileStream stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read))
                book = new HSSFWorkbook(stream);

            HSSFPalette palette = book.GetCustomPalette();
            for (int s = 0; s < book.NumberOfSheets; s++)
            {
                ISheet source = book.GetSheetAt(s);
                ExcelWorksheet sheet = new ExcelWorksheet(source.SheetName);
                sheet.DefaultColumnWidth = (int)(source.DefaultColumnWidth * 256);
                _worksheets.Add(sheet);

                int lastColumn = -1;
                for (int r = 0; r <= source.LastRowNum; r++)
                {
                    IRow row = source.GetRow(r);
                    ExcelRow excelRow = sheet.Rows[r];
                    if (row == null) continue;
                    excelRow.Height = row.Height;
                    excelRow.OutlineLevel = row.OutlineLevel;
                    if (row.IsFormatted && row.RowStyle != null) CopyStyle(book, palette, row.RowStyle, excelRow.Style);

                    for (int c = 0; c < row.LastCellNum; c++)
                    {
                        ICell cell = row.GetCell(c);
                        if (cell == null) continue;
                        ExcelCell excelCell = sheet.Cells[r, c];
                        excelCell.Value = ReadValue(cell);
                        CopyStyle(book, palette, cell.CellStyle, excelCell.Style);
                        lastColumn = Math.Max(lastColumn, c);
                    }
                }
                for (int c = 0; c <= lastColumn; c++)
                {
                    ExcelColumn column = sheet.Columns[c];
                    column.Width = (int)source.GetColumnWidth(c);
                    column.OutlineLevel = source.GetColumnOutlineLevel(c);
                }
                for (int m = 0; m < source.NumMergedRegions; m++)
                {
                    CellRangeAddress merged = source.GetMergedRegion(m);
                    sheet.AddMergedRange(merged.FirstRow, merged.FirstColumn, merged.LastRow, merged.LastColumn);
                }
                foreach (int rowBreak in source.RowBreaks) sheet.HorizontalPageBreaks.Add(rowBreak + 1);
                foreach (int columnBreak in source.ColumnBreaks) sheet.VerticalPageBreaks.Add(columnBreak + 1);
            }

            // A name is listed on the sheet its area lies on; the built-in print names are
            // named by their one-character code, as Excel stores them.
            for (int n = 0; n < book.NumberOfNames; n++)
            {
                IName name = book.GetNameAt(n);
                AreaReference area;
                try
                {
                    area = new AreaReference(name.RefersToFormula, NPOI.SS.SpreadsheetVersion.EXCEL97);
                }
                catch (Exception)
                {
                    continue;
                }
                string sheetName = area.FirstCell.SheetName;
                int index = name.SheetIndex >= 0 ? name.SheetIndex : book.GetSheetIndex(sheetName ?? "");
                if (index < 0 || index >= _worksheets.Count) continue;
                ExcelWorksheet sheet = _worksheets[index];
                string text = name.NameName;
                if (string.Compare(text, "Print_Area", true) == 0) text = "\u0006";
                else if (string.Compare(text, "Print_Titles", true) == 0) text = "\u0007";
                sheet.NamedRanges.Add(new NamedRange(text, sheet.CreateRange(area.FirstCell.Row, area.FirstCell.Col, area.LastCell.Row, area.LastCell.Col)));
            }
        }

        private static object ReadValue(ICell cell)
        {
            CellType type = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
            switch (type)
            {
                case CellType.Numeric: return cell.NumericCellValue;
                case CellType.String: return cell.StringCellValue;
                case CellType.Boolean: return cell.BooleanCellValue;
                default: return null;
            }
        }

        private static Color ToColor(HSSFPalette palette, short index, Color otherwise)
        {
            HSSFColor colour = palette.GetColor(index);
            if (colour == null || index == HSSFColor.Automatic.Index) return otherwise;
            byte[] rgb = colour.RGB;
            return Color.FromArgb(rgb[0], rgb[1], rgb[2]);
        }

        private static void CopyStyle(HSSFWorkbook book, HSSFPalette palette, ICellStyle source, CellStyle style)
        {
            // Index 15 is the cell format every unformatted cell uses.
            style.IsDefault = source.Index == 15 || source.Index == 0;
            IFont font = source.GetFont(book);
            style.Font.Name = font.FontName;
            style.Font.Size = (int)font.FontHeight;
            style.Font.Italic = font.IsItalic;
            style.Font.Weight = font.IsBold ? 700 : 400;
            style.Font.Color = ToColor(palette, font.Color, Color.Black);
            // The general format is the empty format string, as the library's callers read it.
            string format = source.GetDataFormatString() ?? "";
            style.NumberFormat = string.Equals(format, "General", StringComparison.OrdinalIgnoreCase) ? "" : format;
            style.HorizontalAlignment = ToHorizontal(source.Alignment);
            style.VerticalAlignment = ToVertical(source.VerticalAlignment);
            style.FillPattern.PatternStyle = source.FillPattern == NPOI.SS.UserModel.FillPattern.NoFill ? FillPatternStyle.None
                : source.FillPattern == NPOI.SS.UserModel.FillPattern.SolidForeground ? FillPatternStyle.Solid : FillPatternStyle.Pattern;
            style.FillPattern.PatternForegroundColor = ToColor(palette, source.FillForegroundColor, Color.White);
            SetBorder(style.Borders[IndividualBorder.Left], source.BorderLeft, ToColor(palette, source.LeftBorderColor, Color.Black));
            SetBorder(style.Borders[IndividualBorder.Right], source.BorderRight, ToColor(palette, source.RightBorderColor, Color.Black));
            SetBorder(style.Borders[IndividualBorder.Top], source.BorderTop, ToColor(palette, source.TopBorderColor, Color.Black));
            SetBorder(style.Borders[IndividualBorder.Bottom], source.BorderBottom, ToColor(palette, source.BottomBorderColor, Color.Black));
        }

        private static void SetBorder(CellBorder border, BorderStyle style, Color colour)
        {
            switch (style)
            {
                case BorderStyle.Thin: border.LineStyle = LineStyle.Thin; break;
                case BorderStyle.Medium: border.LineStyle = LineStyle.Medium; break;
                case BorderStyle.Dashed: border.LineStyle = LineStyle.Dashed; break;
                case BorderStyle.Dotted: border.LineStyle = LineStyle.Dotted; break;
                case BorderStyle.Thick: border.LineStyle = LineStyle.Thick; break;
                case BorderStyle.Double: border.LineStyle = LineStyle.DoubleLine; break;
                case BorderStyle.Hair: border.LineStyle = LineStyle.Hair; break;
                case BorderStyle.MediumDashed: border.LineStyle = LineStyle.MediumDashed; break;
                case BorderStyle.DashDot: border.LineStyle = LineStyle.DashDot; break;
                case BorderStyle.MediumDashDot: border.LineStyle = LineStyle.MediumDashDot; break;
                case BorderStyle.DashDotDot: border.LineStyle = LineStyle.DashDotDot; break;
                case BorderStyle.MediumDashDotDot: border.LineStyle = LineStyle.MediumDashDotDot; break;
                case BorderStyle.SlantedDashDot: border.LineStyle = LineStyle.SlantDashDot; break;
                default: border.LineStyle = LineStyle.None; break;
            }
            border.LineColor = colour;
        }

        private static HorizontalAlignmentStyle ToHorizontal(NPOI.SS.UserModel.HorizontalAlignment alignment)
        {
            switch (alignment)
            {
                case NPOI.SS.UserModel.HorizontalAlignment.Left: return HorizontalAlignmentStyle.Left;
                case NPOI.SS.UserModel.HorizontalAlignment.Center: return HorizontalAlignmentStyle.Center;
                case NPOI.SS.UserModel.HorizontalAlignment.Right: return HorizontalAlignmentStyle.Right;
                case NPOI.SS.UserModel.HorizontalAlignment.Fill: return HorizontalAlignmentStyle.Fill;
                case NPOI.SS.UserModel.HorizontalAlignment.Justify: return HorizontalAlignmentStyle.Justify;
                case NPOI.SS.UserModel.HorizontalAlignment.CenterSelection: return HorizontalAlignmentStyle.CenterAcross;
                default: return HorizontalAlignmentStyle.General;
            }
        }

        private static VerticalAlignmentStyle ToVertical(NPOI.SS.UserModel.VerticalAlignment alignment)
        {
            switch (alignment)
            {
                case NPOI.SS.UserModel.VerticalAlignment.Top: return VerticalAlignmentStyle.Top;
                case NPOI.SS.UserModel.VerticalAlignment.Center: return VerticalAlignmentStyle.Center;
                case NPOI.SS.UserModel.VerticalAlignment.Justify: return VerticalAlignmentStyle.Justify;
                default: return VerticalAlignmentStyle.Bottom;
            }
        }

        /// <summary>
        /// Reads a delimited text file into one sheet named after the file. Quoted fields may
        /// hold the delimiter, line breaks and doubled quotes; numbers become numbers.
        /// </summary>
        public void LoadCsv(string fileName, CsvType csvType)
        {
            char delimiter = csvType == CsvType.SemicolonDelimited ? ';' : csvType == CsvType.TabDelimited ? '\t' : ',';
            _worksheets.Clear();
            ExcelWorksheet sheet = new ExcelWorksheet(Path.GetFileNameWithoutExtension(fileName));
            _worksheets.Add(sheet);

            string text = File.ReadAllText(fileName);
            int row = 0, column = 0;
            StringBuilder field = new StringBuilder();
            bool inQuotes = false, quoted = false, any = false;
            for (int i = 0; i <= text.Length; i++)
            {
                char ch = i < text.Length ? text[i] : '\n';
                if (inQuotes)
                {
                    if (ch == '"' && i + 1 < text.Length && text[i + 1] == '"') { field.Append('"'); i++; }
                    else if (ch == '"') inQuotes = false;
                    else field.Append(ch);
                    continue;
                }
                if (ch == '"') { inQuotes = true; quoted = true; any = true; continue; }
                if (ch == delimiter || ch == '\n')
                {
                    if (any || field.Length > 0 || ch == delimiter || column > 0)
                        SetCsvValue(sheet, row, column, field.ToString(), quoted);
                    field.Length = 0;
                    quoted = false;
                    any = false;
                    if (ch == delimiter) column++;
                    else if (column > 0 || i < text.Length) { row++; column = 0; }
                    continue;
                }
                if (ch == '\r') continue;
                field.Append(ch);
                any = true;
            }
        }

        private static void SetCsvValue(ExcelWorksheet sheet, int row, int column, string text, bool quoted)
        {
            if (text.Length == 0 && !quoted) return;
            double number;
            if (!quoted && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                sheet.Cells[row, column].Value = number;
            else
                sheet.Cells[row, column].Value = text;
        }
    }
}
