/*
 * Applies number formats, font attributes, other style properties, borders and merge spans to
 * worksheet cells, row defaults and column defaults, and serializes the three lookup tables these
 * rely on. Cells, rows and columns hold integer indices into a style table, cells also hold
 * indices into a format table, and each style holds an index into a font table. Each style change
 * reads the current style at the target's index, alters one property, and stores the index that
 * Find reports for the altered style back on the target. Range and range-array overloads expand
 * into per-position calls on the sheet named by the range's SheetID. A negative column addresses a
 * row default, a negative row a column default, and both negative walk the rows.
 */
namespace Agora.Athena.Datasources
{
    using System;
    using Agora.Athena.Formatting;
    using System.Drawing;
    using Agora.Athena;
    using Agora.Common.ExcelNumberFormat;

    /// <summary>
    /// Owns the font, format and style tables for one workbook. The workbook reference resolves a
    /// range's SheetID to its worksheet, and the indentation steps also read styles through the
    /// workbook's FormatManager.
    /// </summary>
    public class AthenaFormatManager
    {
        /// <summary>
        /// Set once by the constructor and used for every GetSheet lookup below.
        /// </summary>
        private AthenaWorkbook _workbook;
        /// <summary>
        /// Font table that each style's FontIndex points into; the font helpers store whatever
        /// index Find returns for an altered font.
        /// </summary>
        private AthenaFonts _fonts = new AthenaFonts();
        /// <summary>
        /// Number-format table addressed by a cell's Format value; SetFormat finds the index for a
        /// format string, and the decimal steps read the string back by that index.
        /// </summary>
        private AthenaFormats _formats = new AthenaFormats();
        /// <summary>
        /// Style table addressed by the Style value of cells, rows and columns. Index 0 has a
        /// special role here: cells with style 0 are skipped when a row or column default changes,
        /// and SelectBorderTypes.None reads style 0's bottom border color.
        /// </summary>
        private AthenaStyles _styles = new AthenaStyles();

        /// <summary>
        /// The three tables start as new instances; only the workbook link comes from the caller.
        /// </summary>
        internal AthenaFormatManager(AthenaWorkbook workbook)
        {
            this._workbook = workbook;
        }

        /// <summary>
        /// Writes fonts, then formats, then styles. FromBinaryReader reads in the same order, so
        /// changing one order without the other misaligns the stream.
        /// </summary>
        internal void ToBinaryWriter(System.IO.BinaryWriter bw)
        {
            this._fonts.ToBinaryWriter(bw);
            this._formats.ToBinaryWriter(bw);
            this._styles.ToBinaryWriter(bw);
        }

        /// <summary>
        /// Fills the tables in the order ToBinaryWriter wrote them. Styles refer to fonts by index,
        /// so the fonts read here are the ones the styles read after them point at.
        /// </summary>
        internal void FromBinaryReader(System.IO.BinaryReader br)
        {
            this._fonts.FromBinaryReader(br);
            this._formats.FromBinaryReader(br);
            this._styles.FromBinaryReader(br);
        }

        /// <summary>
        /// The internal setters swap a whole table; stored Style, Format and FontIndex values then
        /// resolve against the replacement.
        /// </summary>
        public AthenaStyles Styles
        {
            get { return this._styles; }
            internal set { this._styles = value; }
        }

        public AthenaFonts Fonts
        {
            get { return this._fonts; }
            internal set { this._fonts = value; }
        }

        public AthenaFormats Formats
        {
            get { return this._formats; }
            internal set { this._formats = value; }
        }

        /// <summary>
        /// Applies the format to each range in array order, so where ranges overlap the later one
        /// wins. An empty array does nothing; a null array throws NullReferenceException at
        /// ranges.Length.
        /// </summary>
        public void SetFormat(AthenaRange[] ranges, string format)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetFormat(ranges[i], format);
            }
        }

        /// <summary>
        /// Visits Row1..Row2 and Col1..Col2 inclusive, so a range whose first bound exceeds its
        /// second visits nothing. A range with Row1 = Row2 = -1 and Col1 = Col2 = 2 reaches
        /// SetFormat(-1, 2, ...) and sets the default for column 2 rather than a cell.
        /// </summary>
        public void SetFormat(AthenaRange range, string format)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetFormat(row, col, format, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Steps up the decimals of the numeric cells in each range, one range after another.
        /// </summary>
        public void SetFormatIncreaseDecimal(AthenaRange[] ranges)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetFormatIncreaseDecimal(ranges[i]);
            }
        }

        /// <summary>
        /// Non-numeric cells are skipped. A numeric cell on format index 0 gets a new format built
        /// from the digits after the separator in its Formula text; any other numeric cell gets the
        /// format ExcelFunctions derives from its current format string.
        /// </summary>
        public void SetFormatIncreaseDecimal(AthenaRange range)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    // The cell is read from the same sheet that the SetFormat call below writes
                    // to.
                    AthenaCell _cell = _workbook.GetSheet(range.SheetID).GetCellAt(row, col);
                    if (_cell.IsNumber)
                    {
                        // Format index 0 is the only case where a format string is built from the
                        // value instead of from an existing format.
                        if (_cell.Format == 0)
                        {
                            // Build a format that has at least one decimal and copy over the negative
                            // setup
                            Int32 separatorIndex = _cell.Formula.IndexOf(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
                            // Counts the characters after the culture's decimal separator in the
                            // Formula text. With '.' as separator, "3.14" gives index 1 and 4 - 1
                            // - 1 = 2 decimals; "5" has no separator and gives 0.
                            Int32 decimalCount = separatorIndex < 0 ? 0 : _cell.Formula.Length - separatorIndex - 1;
                            String additionalDecimals = "";
                            // Runs decimalCount + 1 times, one zero more than the value shows:
                            // "3.14" yields "000" and "5" yields "0".
                            for (int i = 0; i <= decimalCount; i++)
                            {
                                additionalDecimals += "0";
                            }
                            // Joins a positive section and a negative section with ';', the
                            // negative one led by the culture's negative sign. With '.' and '-',
                            // "3.14" becomes "##0.000;-##0.000". The result depends on
                            // CurrentCulture at the time of the call.
                            this.SetFormat(row, col, "##0" + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator + additionalDecimals + ';' + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NegativeSign + "##0" + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator + additionalDecimals, this._workbook.GetSheet(range.SheetID));
                        }
                        else
                        {
                            // The current format string is taken by the cell's Format index and
                            // passed to ExcelFunctions.IncreaseDecimalPlaces; SetFormat then finds
                            // the index of the returned string.
                            this.SetFormat(row, col, Agora.Common.ExcelNumberFormat.ExcelFunctions.IncreaseDecimalPlaces(_formats[_cell.Format]), this._workbook.GetSheet(range.SheetID));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Applies the decimal decrease to each range in array order.
        /// </summary>
        public void SetFormatDecreaseDecimal(AthenaRange[] ranges)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetFormatDecreaseDecimal(ranges[i]);
            }
        }

        /// <summary>
        /// Mirrors SetFormatIncreaseDecimal but aims for one decimal fewer than the value shows;
        /// non-numeric cells are left untouched.
        /// </summary>
        public void SetFormatDecreaseDecimal(AthenaRange range)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    AthenaCell _cell = _workbook.GetSheet(range.SheetID).GetCellAt(row, col);
                    if (_cell.IsNumber)
                    {
                        if (_cell.Format == 0)
                        {
                            // Build a format that has one less decimal than_cell's value contains and copy over
                            // the negative setup.
                            Int32 separatorIndex = _cell.Formula.IndexOf(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator);
                            // Same count as the increase path: characters after the culture's
                            // decimal separator, or 0 when the Formula text has none.
                            Int32 decimalCount = separatorIndex < 0 ? 0 : _cell.Formula.Length - separatorIndex - 1;
                            String additionalDecimals = "";
                            // Runs decimalCount - 1 times: "3.14" gives one zero, while "3.1" and
                            // "5" give none.
                            for (int i = 0; i < decimalCount - 1; i++)
                            {
                                additionalDecimals += "0";
                            }
                            // With '.' and '-', "3.14" yields "##0.0;-##0.0" and "3.1" yields
                            // "##0.;-##0.", which keeps the separator with no digit placeholder
                            // after it.
                            this.SetFormat(row, col, "##0" + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator + additionalDecimals + ';' + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NegativeSign + "##0" + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator + additionalDecimals, this._workbook.GetSheet(range.SheetID));
                        }
                        else
                        {
                            // A cell with an explicit format goes through
                            // ExcelFunctions.DecreaseDecimalPlaces on the string at its Format
                            // index, and the result is re-indexed by SetFormat.
                            this.SetFormat(row, col, Agora.Common.ExcelNumberFormat.ExcelFunctions.DecreaseDecimalPlaces(_formats[_cell.Format]), this._workbook.GetSheet(range.SheetID));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// A negative column selects a row default and a negative row a column default. Setting a
        /// row or column default also rewrites each defined cell on it whose Format is above 0, so
        /// cells on format 0 keep index 0 while explicitly formatted cells take the new format.
        /// </summary>
        public void SetFormat(int row, int column, string format, AthenaWorksheet worksheet)
        {
            // Found once and reused for a row or column default; each recursive per-cell call
            // finds it again for itself.
            int index = this._formats.Find(format);
            if (column < 0)
            {
                // When row is negative as well, no row default is written. Instead it visits each
                // row from row + 1 onward, which starts at row 0 for row = -1.
                if (row < 0)
                {
                    // Each call made here keeps column negative, so a row at 0 or above takes the
                    // row-default branch below; a start such as row = -2 first recurses with -1,
                    // which then starts at 0.
                    for (int j = row + 1; j < worksheet.RowCount; j++)
                    {
                        this.SetFormat(j, column, format, worksheet);
                    }
                    return;
                }
                // The row default is written first; the loop then checks columns 0 to ColumnCount
                // - 1 of that row.
                worksheet.SetRowFormatAt(row, index);
                for (int i = 0; i < worksheet.ColumnCount; i++)
                {
                    // IsCellDefined is tested before GetCellAt is reached; the recursive call has
                    // non-negative row and column and so ends in SetFormatAt.
                    if (worksheet.IsCellDefined(row, i) && worksheet.GetCellAt(row, i).Format > 0)
                    {
                        this.SetFormat(row, i, format, worksheet);
                    }
                }
            }
            else if (row < 0)
            {
                // Column default first, then rows 0 to RowCount - 1 of that column, with the same
                // defined and Format > 0 test as the row case.
                worksheet.SetColumnFormatAt(column, index);
                for (int k = 0; k < worksheet.RowCount; k++)
                {
                    if (worksheet.IsCellDefined(k, column) && worksheet.GetCellAt(k, column).Format > 0)
                    {
                        this.SetFormat(k, column, format, worksheet);
                    }
                }
            }
            else
            {
                // A single cell takes the index found at the top.
                worksheet.SetFormatAt(row, column, index);
            }
        }

        /// <summary>
        /// Shared pattern of the font helpers: take the style at baseStyle and its font, change one
        /// font property, store the index Find reports for that font as the style's FontIndex, and
        /// return the index Find reports for the changed style. The caller stores that returned
        /// index on the cell, row or column.
        /// </summary>
        private Int32 SetIsBold(Int32 baseStyle, Boolean isBold)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.IsBold = isBold;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        /// <summary>
        /// Applies bold to each range in array order; an empty array does nothing.
        /// </summary>
        public void SetIsBold(AthenaRange[] ranges, Boolean isBold)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsBold(ranges[i], isBold);
            }
        }

        /// <summary>
        /// Calls the cell-level overload for each position in the inclusive bounds, looking the
        /// sheet up by SheetID for each one.
        /// </summary>
        public void SetIsBold(AthenaRange range, Boolean isBold)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsBold(row, col, isBold, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Routes by sign: column &lt; 0 with row &gt;= 0 updates a row default, column &lt; 0 with
        /// row &lt; 0 walks every row, row &lt; 0 with column &gt;= 0 updates a column default, and
        /// both non-negative update one cell. The setters for the other attributes below route the
        /// same way.
        /// </summary>
        public void SetIsBold(int row, int column, Boolean isBold, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    // The row's current style is the base, so the other properties of the row
                    // default carry over and only bold changes.
                    worksheet.SetRowStyleAt(row, this.SetIsBold(worksheet.GetRowAt(row).Style, isBold));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        // Only defined cells whose Style is above 0 are rewritten; cells on style
                        // 0 keep index 0 after the row default changes.
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsBold(row, col, isBold, worksheet);
                        }
                    }
                }
                else
                {
                    // Each call keeps column negative and has row at 0 or above, so every row's
                    // default and its styled cells are updated through the branch above.
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsBold(r, column, isBold, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    // Column default first, then each defined cell in that column whose Style is
                    // above 0.
                    worksheet.SetColumnStyleAt(column, this.SetIsBold(worksheet.GetColumnAt(column).Style, isBold));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsBold(r, column, isBold, worksheet);
                        }
                    }
                }
                else
                {
                    // EnsureSize receives row + 1 and column + 1, the counts that make zero-based
                    // index row and column fall inside the sheet before GetCellAt reads the cell.
                    worksheet.EnsureSize(row + 1, column + 1);
                    worksheet.SetStyleAt(row, column, this.SetIsBold(worksheet.GetCellAt(row, column).Style, isBold));
                }
            }
        }

        /// <summary>
        /// Same pattern as the bold helper, changing IsItalic on the style's font.
        /// </summary>
        private Int32 SetIsItalic(Int32 baseStyle, Boolean isItalic)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.IsItalic = isItalic;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        public void SetIsItalic(AthenaRange[] ranges, Boolean isItalic)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsItalic(ranges[i], isItalic);
            }
        }

        public void SetIsItalic(AthenaRange range, Boolean isItalic)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsItalic(row, col, isItalic, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Routing and the Style &gt; 0 rule are the same as in SetIsBold; the italic flag of each
        /// reached style's font is the only property changed.
        /// </summary>
        public void SetIsItalic(int row, int column, Boolean isItalic, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIsItalic(worksheet.GetRowAt(row).Style, isItalic));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsItalic(row, col, isItalic, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsItalic(r, column, isItalic, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIsItalic(worksheet.GetColumnAt(column).Style, isItalic));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsItalic(r, column, isItalic, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetIsItalic(worksheet.GetCellAt(row, column).Style, isItalic));
                }
            }
        }

        /// <summary>
        /// Changes IsStrikeThrough on the font; the style is pointed at whatever index Find gives
        /// for the changed font.
        /// </summary>
        private Int32 SetIsStrikeThrough(Int32 baseStyle, Boolean isStrikeThrough)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.IsStrikeThrough = isStrikeThrough;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        public void SetIsStrikeThrough(AthenaRange[] ranges, Boolean isStrikeThrough)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsStrikeThrough(ranges[i], isStrikeThrough);
            }
        }

        public void SetIsStrikeThrough(AthenaRange range, Boolean isStrikeThrough)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsStrikeThrough(row, col, isStrikeThrough, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same four-way routing as SetIsBold, applied to the strike-through flag.
        /// </summary>
        public void SetIsStrikeThrough(int row, int column, Boolean isStrikeThrough, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIsStrikeThrough(worksheet.GetRowAt(row).Style, isStrikeThrough));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsStrikeThrough(row, col, isStrikeThrough, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsStrikeThrough(r, column, isStrikeThrough, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIsStrikeThrough(worksheet.GetColumnAt(column).Style, isStrikeThrough));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsStrikeThrough(r, column, isStrikeThrough, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetIsStrikeThrough(worksheet.GetCellAt(row, column).Style, isStrikeThrough));
                }
            }
        }

        /// <summary>
        /// Changes IsUnderlined on the font, then re-indexes font and style through Find.
        /// </summary>
        private Int32 SetIsUnderlined(Int32 baseStyle, Boolean isUnderlined)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.IsUnderlined = isUnderlined;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        public void SetIsUnderlined(AthenaRange[] ranges, Boolean isUnderlined)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsUnderlined(ranges[i], isUnderlined);
            }
        }

        public void SetIsUnderlined(AthenaRange range, Boolean isUnderlined)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsUnderlined(row, col, isUnderlined, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold; row and column defaults are written before their defined,
        /// styled cells.
        /// </summary>
        public void SetIsUnderlined(int row, int column, Boolean isUnderlined, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIsUnderlined(worksheet.GetRowAt(row).Style, isUnderlined));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsUnderlined(row, col, isUnderlined, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsUnderlined(r, column, isUnderlined, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIsUnderlined(worksheet.GetColumnAt(column).Style, isUnderlined));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsUnderlined(r, column, isUnderlined, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetIsUnderlined(worksheet.GetCellAt(row, column).Style, isUnderlined));
                }
            }
        }

        /// <summary>
        /// The color goes on the style's font, not the style, so two styles that differ only in
        /// text color also differ in FontIndex.
        /// </summary>
        private Int32 SetForecolor(Int32 baseStyle, Color color)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.Color = color;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        public void SetForecolor(AthenaRange[] ranges, Color color)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetForecolor(ranges[i], color);
            }
        }

        public void SetForecolor(AthenaRange range, Color color)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetForecolor(row, col, color, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold; the single-cell branch calls EnsureSize with row + 1 and
        /// column + 1 before reading the cell.
        /// </summary>
        public void SetForecolor(int row, int column, Color color, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetForecolor(worksheet.GetRowAt(row).Style, color));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetForecolor(row, col, color, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetForecolor(r, column, color, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetForecolor(worksheet.GetColumnAt(column).Style, color));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetForecolor(r, column, color, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.EnsureSize(row + 1, column + 1);
                    worksheet.SetStyleAt(row, column, this.SetForecolor(worksheet.GetCellAt(row, column).Style, color));
                }
            }
        }

        /// <summary>
        /// Replaces the font name on the style's font and re-indexes font and style through Find.
        /// </summary>
        private Int32 SetFontName(Int32 baseStyle, String fontName)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.FontName = fontName;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        public void SetFontName(AthenaRange[] ranges, String fontName)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetFontName(ranges[i], fontName);
            }
        }

        public void SetFontName(AthenaRange range, String fontName)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetFontName(row, col, fontName, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold, applied to the font name.
        /// </summary>
        public void SetFontName(int row, int column, String fontName, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetFontName(worksheet.GetRowAt(row).Style, fontName));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetFontName(row, col, fontName, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetFontName(r, column, fontName, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetFontName(worksheet.GetColumnAt(column).Style, fontName));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetFontName(r, column, fontName, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetFontName(worksheet.GetCellAt(row, column).Style, fontName));
                }
            }
        }

        /// <summary>
        /// Size is a Single on the font; the changed font is looked up through Find like the other
        /// font attributes.
        /// </summary>
        private Int32 SetFontSize(Int32 baseStyle, Single fontSize)
        {
            AthenaStyle style = this._styles[baseStyle];
            AthenaFont font = this._fonts[style.FontIndex];

            font.Size = fontSize;
            style.FontIndex = this._fonts.Find(font);

            return this._styles.Find(style);
        }

        public void SetFontSize(AthenaRange[] ranges, Single fontSize)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetFontSize(ranges[i], fontSize);
            }
        }

        public void SetFontSize(AthenaRange range, Single fontSize)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetFontSize(row, col, fontSize, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold, applied to the font size.
        /// </summary>
        public void SetFontSize(int row, int column, Single fontSize, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetFontSize(worksheet.GetRowAt(row).Style, fontSize));
                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetFontSize(row, col, fontSize, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetFontSize(r, column, fontSize, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetFontSize(worksheet.GetColumnAt(column).Style, fontSize));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetFontSize(r, column, fontSize, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetFontSize(worksheet.GetCellAt(row, column).Style, fontSize));
                }
            }
        }

        /// <summary>
        /// Background color is a style property, so the font table is not touched and only the
        /// style index changes.
        /// </summary>
        private Int32 SetBackgroundColor(Int32 baseStyle, Color backgroundColor)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.BackgroundColor = backgroundColor;
            return this._styles.Find(style);
        }

        public void SetBackgroundColor(AthenaRange[] ranges, Color backgroundColor)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetBackgroundColor(ranges[i], backgroundColor);
            }
        }

        public void SetBackgroundColor(AthenaRange range, Color backgroundColor)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetBackgroundColor(row, col, backgroundColor, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold; the single-cell branch calls EnsureSize first.
        /// </summary>
        public void SetBackgroundColor(int row, int column, Color backgroundColor, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetBackgroundColor(worksheet.GetRowAt(row).Style, backgroundColor));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetBackgroundColor(row, col, backgroundColor, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetBackgroundColor(r, column, backgroundColor, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetBackgroundColor(worksheet.GetColumnAt(column).Style, backgroundColor));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetBackgroundColor(r, column, backgroundColor, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.EnsureSize(row + 1, column + 1);
                    worksheet.SetStyleAt(row, column, this.SetBackgroundColor(worksheet.GetCellAt(row, column).Style, backgroundColor));
                }
            }
        }

        /// <summary>
        /// Sets the style's Hidden flag; the font is not involved.
        /// </summary>
        private Int32 SetIsHidden(Int32 baseStyle, Boolean isHidden)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.Hidden = isHidden;
            return this._styles.Find(style);
        }

        public void SetIsHidden(AthenaRange[] ranges, Boolean isHidden)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsHidden(ranges[i], isHidden);
            }
        }

        public void SetIsHidden(AthenaRange range, Boolean isHidden)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsHidden(row, col, isHidden, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold, applied to the Hidden flag.
        /// </summary>
        public void SetIsHidden(int row, int column, Boolean isHidden, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIsHidden(worksheet.GetRowAt(row).Style, isHidden));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsHidden(row, col, isHidden, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsHidden(r, column, isHidden, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIsHidden(worksheet.GetColumnAt(column).Style, isHidden));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsHidden(r, column, isHidden, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetIsHidden(worksheet.GetCellAt(row, column).Style, isHidden));
                }
            }
        }

        /// <summary>
        /// Sets HorizontalAlignment on the style and returns the index Find reports for it.
        /// </summary>
        private Int32 SetHorizontalAlignment(Int32 baseStyle, AthenaAlignments alignment)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.HorizontalAlignment = alignment;
            return this._styles.Find(style);
        }

        public void SetHorizontalAlignment(AthenaRange[] ranges, AthenaAlignments alignment)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetHorizontalAlignment(ranges[i], alignment);
            }
        }

        public void SetHorizontalAlignment(AthenaRange range, AthenaAlignments alignment)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetHorizontalAlignment(row, col, alignment, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold, applied to horizontal alignment.
        /// </summary>
        public void SetHorizontalAlignment(int row, int column, AthenaAlignments alignment, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetHorizontalAlignment(worksheet.GetRowAt(row).Style, alignment));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetHorizontalAlignment(row, col, alignment, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetHorizontalAlignment(r, column, alignment, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetHorizontalAlignment(worksheet.GetColumnAt(column).Style, alignment));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetHorizontalAlignment(r, column, alignment, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetHorizontalAlignment(worksheet.GetCellAt(row, column).Style, alignment));
                }
            }
        }

        /// <summary>
        /// Sets VerticalAlignment on the style and returns the index Find reports for it.
        /// </summary>
        private Int32 SetVerticalAlignment(Int32 baseStyle, AthenaAlignments alignment)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.VerticalAlignment = alignment;
            return this._styles.Find(style);
        }

        public void SetVerticalAlignment(AthenaRange[] ranges, AthenaAlignments alignment)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetVerticalAlignment(ranges[i], alignment);
            }
        }

        public void SetVerticalAlignment(AthenaRange range, AthenaAlignments alignment)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetVerticalAlignment(row, col, alignment, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold, applied to vertical alignment.
        /// </summary>
        public void SetVerticalAlignment(int row, int column, AthenaAlignments alignment, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetVerticalAlignment(worksheet.GetRowAt(row).Style, alignment));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetVerticalAlignment(row, col, alignment, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetVerticalAlignment(r, column, alignment, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetVerticalAlignment(worksheet.GetColumnAt(column).Style, alignment));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetVerticalAlignment(r, column, alignment, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetVerticalAlignment(worksheet.GetCellAt(row, column).Style, alignment));
                }
            }
        }

        /// <summary>
        /// Stores the value as given; the 0 to 15 clamp happens in the public cell-level overload
        /// before this is reached.
        /// </summary>
        private Int32 SetIndentation(Int32 baseStyle, Int32 indentation)
        {
            AthenaStyle style = this._styles[baseStyle];

            style.Indentation = indentation;

            return this._styles.Find(style);
        }

        /// <summary>
        /// Applies one fixed indentation to each range in array order.
        /// </summary>
        public void SetIndentation(AthenaRange[] ranges, int indentation)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIndentation(ranges[i], indentation);
            }
        }

        /// <summary>
        /// Raises the indentation of each range by one step, range after range.
        /// </summary>
        public void SetIndentation_Increase(AthenaRange[] ranges)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIndentation_Increase(ranges[i]);
            }
        }

        /// <summary>
        /// Each cell's new indentation is its current style's Indentation plus one, read through
        /// the workbook's FormatManager; the cell-level overload clamps to 0..15, so a cell already
        /// at 15 stays at 15.
        /// </summary>
        public void SetIndentation_Increase(AthenaRange range)
        {
            AthenaWorksheet _sheet = this._workbook.GetSheet(range.SheetID);

            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIndentation(row, col, this._workbook.FormatManager.Styles[_sheet.GetCellAt(row, col).Style].Indentation + 1, _sheet);
                }
            }
        }

        public void SetIndentation_Decrease(AthenaRange[] ranges)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIndentation_Decrease(ranges[i]);
            }
        }

        /// <summary>
        /// Each cell's new indentation is its current value minus one; at 0 this gives -1, which
        /// the cell-level overload clamps back to 0.
        /// </summary>
        public void SetIndentation_Decrease(AthenaRange range)
        {
            AthenaWorksheet _sheet = this._workbook.GetSheet(range.SheetID);

            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIndentation(row, col, this._workbook.FormatManager.Styles[_sheet.GetCellAt(row, col).Style].Indentation - 1, _sheet);
                }
            }
        }

        /// <summary>
        /// Negative bounds pass straight through and select a row or column default in the
        /// cell-level overload.
        /// </summary>
        public void SetIndentation(AthenaRange range, int indentation)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIndentation(row, col, indentation, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Clamps before routing, so a request of 20 stores 15 and -3 stores 0, and every row,
        /// column and cell reached by the recursion gets the clamped value.
        /// </summary>
        public void SetIndentation(int row, int column, int indentation, AthenaWorksheet worksheet)
        {
            if (indentation < 0)
            {
                indentation = 0;
            }
            else if (indentation > 15)
            {
                indentation = 15;
            }

            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIndentation(worksheet.GetRowAt(row).Style, indentation));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIndentation(row, col, indentation, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIndentation(r, column, indentation, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIndentation(worksheet.GetColumnAt(column).Style, indentation));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIndentation(r, column, indentation, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetIndentation(worksheet.GetCellAt(row, column).Style, indentation));
                }
            }
        }

        /// <summary>
        /// Sets the style's Locked flag and returns the index Find reports for it.
        /// </summary>
        private Int32 SetIsLocked(Int32 baseStyle, Boolean isLocked)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.Locked = isLocked;
            return this._styles.Find(style);
        }

        public void SetIsLocked(AthenaRange[] ranges, Boolean isLocked)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsLocked(ranges[i], isLocked);
            }
        }

        public void SetIsLocked(AthenaRange range, Boolean isLocked)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsLocked(row, col, isLocked, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold, applied to the Locked flag.
        /// </summary>
        public void SetIsLocked(int row, int column, Boolean isLocked, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIsLocked(worksheet.GetRowAt(row).Style, isLocked));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsLocked(row, col, isLocked, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsLocked(r, column, isLocked, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIsLocked(worksheet.GetColumnAt(column).Style, isLocked));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsLocked(r, column, isLocked, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.SetStyleAt(row, column, this.SetIsLocked(worksheet.GetCellAt(row, column).Style, isLocked));
                }
            }
        }

        /// <summary>
        /// Sets the style's Wrap flag and returns the index Find reports for it.
        /// </summary>
        private Int32 SetIsWrapped(Int32 baseStyle, Boolean isWrapped)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.Wrap = isWrapped;
            return this._styles.Find(style);
        }

        public void SetIsWrapped(AthenaRange[] ranges, Boolean isWrapped)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetIsWrapped(ranges[i], isWrapped);
            }
        }

        public void SetIsWrapped(AthenaRange range, Boolean isWrapped)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetIsWrapped(row, col, isWrapped, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Same routing as SetIsBold; the single-cell branch calls EnsureSize before reading the
        /// cell.
        /// </summary>
        public void SetIsWrapped(int row, int column, Boolean isWrapped, AthenaWorksheet worksheet)
        {
            if (column < 0)
            {
                if (row >= 0)
                {
                    worksheet.SetRowStyleAt(row, this.SetIsWrapped(worksheet.GetRowAt(row).Style, isWrapped));

                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetIsWrapped(row, col, isWrapped, worksheet);
                        }
                    }
                }
                else
                {
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetIsWrapped(r, column, isWrapped, worksheet);
                    }
                }
            }
            else
            {
                if (row < 0)
                {
                    worksheet.SetColumnStyleAt(column, this.SetIsWrapped(worksheet.GetColumnAt(column).Style, isWrapped));

                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetIsWrapped(r, column, isWrapped, worksheet);
                        }
                    }
                }
                else
                {
                    worksheet.EnsureSize(row + 1, column + 1);
                    worksheet.SetStyleAt(row, column, this.SetIsWrapped(worksheet.GetCellAt(row, column).Style, isWrapped));
                }
            }
        }

        /// <summary>
        /// Each range gets the border type with the black, thin defaults of the two-argument
        /// overload.
        /// </summary>
        public void SetBorder(AthenaRange[] ranges, SelectBorderTypes borderType)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetBorder(ranges[i], borderType);
            }
        }

        /// <summary>
        /// Black and thin are the defaults when only a border type is given.
        /// </summary>
        public void SetBorder(AthenaRange range, SelectBorderTypes borderType)
        {
            this.SetBorder(range, borderType, Color.Black, AthenaBorderWidths.Thin);
        }

        public void SetBorder(AthenaRange range, SelectBorderTypes borderType, Color color)
        {
            this.SetBorder(range, borderType, color, AthenaBorderWidths.Thin);
        }

        /// <summary>
        /// Styles here carry only bottom and right borders, so a top edge is written as the bottom
        /// border of the row above and a left edge as the right border of the column to the left.
        /// The Thick cases use Medium width whatever width is passed; the Double cases put the
        /// Double style on the bottom edge only.
        /// </summary>
        public void SetBorder(AthenaRange range, SelectBorderTypes borderType, Color color, AthenaBorderWidths width)
        {
            switch (borderType)
            {
                case SelectBorderTypes.Bottom:
                    this.SetBorderBottom(range, AthenaBorderStyles.Solid, width, color);
                    break;

                case SelectBorderTypes.Left:
                    this.SetBorderLeft(range, width, color);
                    break;

                case SelectBorderTypes.Right:
                    this.SetBorderRight(range, width, color);
                    break;

                case SelectBorderTypes.ThickBottom:
                    this.SetBorderBottom(range, AthenaBorderStyles.Solid, AthenaBorderWidths.Medium, color);
                    break;

                case SelectBorderTypes.TopBottom:
                    this.SetBorderTop(range, width, color);
                    this.SetBorderBottom(range, AthenaBorderStyles.Solid, width, color);
                    break;

                case SelectBorderTypes.Outline:
                    this.SetBorderBottom(range, AthenaBorderStyles.Solid, width, color);
                    this.SetBorderLeft(range, width, color);
                    this.SetBorderRight(range, width, color);
                    this.SetBorderTop(range, width, color);
                    break;

                case SelectBorderTypes.TopThickBottom:
                    this.SetBorderTop(range, width, color);
                    this.SetBorderBottom(range, AthenaBorderStyles.Solid, AthenaBorderWidths.Medium, color);
                    break;

                case SelectBorderTypes.ThickBox:
                    this.SetBorderBottom(range, AthenaBorderStyles.Solid, AthenaBorderWidths.Medium, color);
                    this.SetBorderLeft(range, AthenaBorderWidths.Medium, color);
                    this.SetBorderRight(range, AthenaBorderWidths.Medium, color);
                    this.SetBorderTop(range, AthenaBorderWidths.Medium, color);
                    break;

                case SelectBorderTypes.All:
                    this.SetBorderAll(range, width, color);
                    break;

                case SelectBorderTypes.None:
                    // Calls SetBorderAll with thin width and the color of style 0's bottom border,
                    // so each edge in the range gets a solid thin border in that color.
                    this.SetBorderAll(range, AthenaBorderWidths.Thin, this._styles[0].BorderBottom.Color);
                    break;

                case SelectBorderTypes.DoubleBottom:
                    this.SetBorderBottom(range, AthenaBorderStyles.Double, width, color);
                    break;

                case SelectBorderTypes.TopDoubleBottom:
                    this.SetBorderTop(range, width, color);
                    this.SetBorderBottom(range, AthenaBorderStyles.Double, width, color);
                    break;
            } // of switch
        }

        /// <summary>
        /// For each cell writes the right border of its left neighbour, the bottom border of the
        /// cell above, and both bottom and right of the cell itself, covering all four edges. At
        /// col = 0 the neighbour is column -1, handled as a row default; at row = 0 the cell above
        /// is row -1, handled as a column default.
        /// </summary>
        private void SetBorderAll(AthenaRange range, AthenaBorderWidths width, Color color)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                for (int col = range.Col1; col <= range.Col2; col++)
                {
                    this.SetBorder(row, col - 1, new AthenaBorder(AthenaBorderStyles.Solid, width, color), true, this._workbook.GetSheet(range.SheetID));
                    this.SetBorder(row - 1, col, new AthenaBorder(AthenaBorderStyles.Solid, width, color), false, this._workbook.GetSheet(range.SheetID));
                    this.SetBorder(row, col, new AthenaBorder(AthenaBorderStyles.Solid, width, color),
                        new AthenaBorder(AthenaBorderStyles.Solid, width, color), this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Writes the bottom border of row Row1 - 1 in each column. With Row1 = 0 that row is -1,
        /// so each column's default and its defined, styled cells receive the bottom border.
        /// </summary>
        private void SetBorderTop(AthenaRange range, AthenaBorderWidths width, Color color)
        {
            for (int col = range.Col1; col <= range.Col2; col++)
            {
                this.SetBorder(range.Row1 - 1, col, new AthenaBorder(AthenaBorderStyles.Solid, width, color), false, this._workbook.GetSheet(range.SheetID));
            }
        }

        /// <summary>
        /// Writes the right border of the Col2 cell in each row of the range.
        /// </summary>
        private void SetBorderRight(AthenaRange range, AthenaBorderWidths width, Color color)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                this.SetBorder(row, range.Col2, new AthenaBorder(AthenaBorderStyles.Solid, width, color), true, this._workbook.GetSheet(range.SheetID));
            }
        }

        /// <summary>
        /// Writes the right border of column Col1 - 1 in each row. With Col1 = 0 that column is -1,
        /// so each row default and its defined, styled cells receive the right border.
        /// </summary>
        private void SetBorderLeft(AthenaRange range, AthenaBorderWidths width, Color color)
        {
            for (int row = range.Row1; row <= range.Row2; row++)
            {
                this.SetBorder(row, range.Col1 - 1, new AthenaBorder(AthenaBorderStyles.Solid, width, color), true, this._workbook.GetSheet(range.SheetID));
            }
        }

        private void SetBorderBottom(AthenaRange range, AthenaBorderStyles style, AthenaBorderWidths width)
        {
            this.SetBorderBottom(range, style, width, Color.Black);
        }

        /// <summary>
        /// Writes the bottom border of each cell in row Row2; the style argument is what lets the
        /// Double cases differ from Solid.
        /// </summary>
        private void SetBorderBottom(AthenaRange range, AthenaBorderStyles style, AthenaBorderWidths width, Color color)
        {
            for (int col = range.Col1; col <= range.Col2; col++)
            {
                this.SetBorder(range.Row2, col, new AthenaBorder(style, width, color), false, this._workbook.GetSheet(range.SheetID));
            }
        }

        /// <summary>
        /// Replaces bottom and right together in one style change. Row and column defaults are
        /// selected by an exact -1, and the routing afterwards follows the same order as the
        /// attribute setters.
        /// </summary>
        public void SetBorder(int row, int column, AthenaBorder bottom, AthenaBorder right, AthenaWorksheet worksheet)
        {
            AthenaStyle style;
            if (column == -1)
            {
                // The base style is the row default, the column default or the cell's style,
                // matching the branch taken further down.
                style = this._styles[worksheet.GetRowAt(row).Style];
            }
            else if (row == -1)
            {
                style = this._styles[worksheet.GetColumnAt(column).Style];
            }
            else
            {
                style = this._styles[worksheet.GetCellAt(row, column).Style];
            }

            // Both borders replace whatever the base style held; the style's other properties
            // carry over.
            style.BorderBottom = bottom;
            style.BorderRight = right;

            if (column == -1)
            {
                if (row >= 0)
                {
                    // Row default first, then each defined cell in the row with Style above 0 gets
                    // the same pair through this overload.
                    worksheet.SetRowStyleAt(row, this._styles.Find(style));
                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetBorder(row, col, bottom, right, worksheet);
                        }
                    }
                }
                else
                {
                    // With row also -1, each row from 0 to RowCount - 1 gets the pair on its row
                    // default.
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetBorder(r, column, bottom, right, worksheet);
                    }
                }
            }
            else
            {
                if (row == -1)
                {
                    // Column default first, then each defined, styled cell in the column.
                    worksheet.SetColumnStyleAt(column, this._styles.Find(style));
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetBorder(r, column, bottom, right, worksheet);
                        }
                    }
                }
                else
                {
                    // A single cell takes the index Find reports for the changed style.
                    worksheet.SetStyleAt(row, column, this._styles.Find(style));
                }
            }
        }

        /// <summary>
        /// Changes one side, chosen by SetRight: true writes BorderRight, false writes
        /// BorderBottom. Defaults are selected with &lt;= -1, so any negative column picks a row
        /// default and any negative row a column default.
        /// </summary>
        public void SetBorder(int row, int column, AthenaBorder border, Boolean SetRight, AthenaWorksheet worksheet)
        {
            AthenaStyle style;
            if (column <= -1)
            {
                style = this._styles[worksheet.GetRowAt(row).Style];
            }
            else if (row <= -1)
            {
                style = this._styles[worksheet.GetColumnAt(column).Style];
            }
            else
            {
                style = this._styles[worksheet.GetCellAt(row, column).Style];
            }

            if (SetRight)
            {
                style.BorderRight = border;
            }
            else
            {
                style.BorderBottom = border;
            }

            if (column <= -1)
            {
                if (row >= 0)
                {
                    // Row default first, then each defined cell in the row whose Style is above 0,
                    // through this same overload.
                    worksheet.SetRowStyleAt(row, this._styles.Find(style));
                    for (int col = 0; col < worksheet.ColumnCount; col++)
                    {
                        if (worksheet.IsCellDefined(row, col) && worksheet.GetCellAt(row, col).Style > 0)
                        {
                            this.SetBorder(row, col, border, SetRight, worksheet);
                        }
                    }
                }
                else
                {
                    // Both negative: each row from 0 takes the border on its row default and its
                    // styled cells.
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        this.SetBorder(r, column, border, SetRight, worksheet);
                    }
                }
            }
            else
            {
                if (row <= -1)
                {
                    // Column default first, then each defined, styled cell in the column.
                    worksheet.SetColumnStyleAt(column, this._styles.Find(style));
                    for (int r = 0; r < worksheet.RowCount; r++)
                    {
                        if (worksheet.IsCellDefined(r, column) && worksheet.GetCellAt(r, column).Style > 0)
                        {
                            this.SetBorder(r, column, border, SetRight, worksheet);
                        }
                    }
                }
                else
                {
                    // A single cell takes the index Find reports for the changed style.
                    worksheet.SetStyleAt(row, column, this._styles.Find(style));
                }
            }
        }

        /// <summary>
        /// A span above 1 in either direction counts as merged, for example 2 x 0 or 0 x 2.
        /// Zero and 1 x 1 do not count as merged.
        /// </summary>
        private Int32 SetMerged(Int32 baseStyle, Int32 rows, Int32 columns)
        {
            // The merged flag is computed from the spans here; the covered-cell loop calls the
            // four-argument version directly with false.
            return this.SetMerged(baseStyle, rows, columns, (rows > 1 || columns > 1));
        }

        /// <summary>
        /// Writes the flag and both spans on the style at baseStyle and returns the index Find
        /// reports for it.
        /// </summary>
        private Int32 SetMerged(Int32 baseStyle, Int32 rows, Int32 columns, Boolean setIsMerged)
        {
            AthenaStyle style = this._styles[baseStyle];
            style.IsMerged = setIsMerged;
            style.MergedColumns = columns;
            style.MergedRows = rows;
            return this._styles.Find(style);
        }

        /// <summary>
        /// Applies the same spans to each range in array order.
        /// </summary>
        public void SetMerged(AthenaRange[] ranges, Int32 rows, Int32 columns)
        {
            for (int i = 0; i < ranges.Length; i++)
            {
                this.SetMerged(ranges[i], rows, columns);
            }
        }

        /// <summary>
        /// A bound of -1 or lower widens to the sheet: Row1 becomes 0 and Row2 becomes RowCount -
        /// 1, and likewise for columns. With Row1 = Row2 = -1 on a sheet of 10 rows, rows 0 to 9
        /// are visited, and each visited cell becomes an anchor with the same spans.
        /// </summary>
        public void SetMerged(AthenaRange range, Int32 rows, Int32 columns)
        {
            for (var row = range.Row1 > -1 ? range.Row1 : 0; row <= (range.Row2 > -1 ? range.Row2 : this._workbook.GetSheet(range.SheetID).RowCount - 1); row++)
            {
                for (var col = range.Col1 > -1 ? range.Col1 : 0; col <= (range.Col2 > -1 ? range.Col2 : this._workbook.GetSheet(range.SheetID).ColumnCount - 1); col++)
                {
                    this.SetMerged(row, col, rows, columns, this._workbook.GetSheet(range.SheetID));
                }
            }
        }

        /// <summary>
        /// Anchors a merge of rows by columns at (row, column). Cells inside the span other than
        /// the anchor get IsMerged false and their distance to the span's far edges; the anchor
        /// gets the full spans. Passing 0 and 0 undoes a merge: the spans are read from the
        /// anchor's style, every covered cell is reset to 0 by 0, then the anchor.
        /// </summary>
        public void SetMerged(int row, int column, Int32 rows, Int32 columns, AthenaWorksheet worksheet)
        {
            Int32 existingRows = 0;
            Int32 existingColumns = 0;

            // Grows the sheet to cover the requested span before any cell inside it is read.
            worksheet.EnsureSize(row + rows + 1, column + columns + 1);

            // The existing merge is read only when both spans are 0; its spans widen the loops
            // while rows and columns stay 0, so each covered cell gets 0, 0 and false.
            if (rows == 0 && columns == 0)
            {
                AthenaStyle s = this._styles[worksheet.GetCellAt(row, column).Style];
                existingRows = s.MergedRows;
                existingColumns = s.MergedColumns;
                // Sized again for the existing span, which can reach beyond the 0 by 0 request.
                worksheet.EnsureSize(row + existingRows + 1, column + existingColumns + 1);
            }

            // Example: rows = 3 and columns = 2 at (2, 3) visit rows 2 to 4 and columns 3 to 4.
            for (int i = row; i < row + rows + existingRows; i++)
            {
                for (int j = column; j < column + columns + existingColumns; j++)
                {
                    // The anchor is skipped here and written last. For cell (3, 4) in the example,
                    // rows gives 2 + 3 - 3 = 2 and columns gives 3 + 2 - 4 = 1, with IsMerged
                    // false.
                    if (i != row || j != column)
                    {
                        // Need to set the affected mergers
                        worksheet.SetStyleAt(i, j, this.SetMerged(worksheet.GetCellAt(i, j).Style, rows > 1 ? row + rows - i : 0, columns > 1 ? column + columns - j : 0, false));
                    }
                }
            }

            // A span of 1 is stored as 0 for each direction. The three-argument SetMerged marks the
            // cell as merged only when a span is above 1, so a 1 x 1 request leaves it unmerged.
            worksheet.SetStyleAt(row, column, this.SetMerged(worksheet.GetCellAt(row, column).Style, rows > 1 ? rows : 0, columns > 1 ? columns : 0));
        }
    }
}
