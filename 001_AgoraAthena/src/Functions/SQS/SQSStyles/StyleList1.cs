/*
 * Supplies one SQS report style by editing the passed-in style and font for header, caption,
 * detail and totals cells, then drawing borders over the finished range. Each per-cell step only
 * runs when its settings flag is enabled. Detail rows alternate between a (192,192,192) fill and
 * white, counted from startRow. The static _lastDetailWasWhite field carries the last detail
 * colour over to the totals row, so detail rows must be formatted before totals for the banding to
 * carry on. ApplyFinalBorders frames the range in (0,128,128), with medium top and bottom edges.
 */
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;

namespace Agora.Athena.Functions.SQS.SQSStyles
{
    // Teal Border
    internal class StyleList1
    {
        /// <summary>
        /// Static, so one value is shared by every call in the process rather than kept per report.
        /// It records whether the most recent detail row got the white fill, and
        /// ApplyTotalsFormatting reads it.
        /// </summary>
        static bool _lastDetailWasWhite = false;

        /// <summary>
        /// Each option is checked on its own, so alignment, font and fill can be enabled
        /// separately. With none enabled, the style and font come back unchanged.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat) == true)
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat) == true)
            {
                font.IsBold = true;
                font.IsItalic = true;
                font.Color = System.Drawing.Color.FromArgb(128, 0, 0);
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat) == true)
            {
                style.BackgroundColor = System.Drawing.Color.FromArgb(192, 192, 192);
                // Clears the per-cell right and bottom borders under the fill; the outline comes
                // from ApplyFinalBorders.
                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }

        }
        /// <summary>
        /// Captions get exactly the same formatting as headers.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
        }
        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat) == true)
            {
                // Banding is measured from startRow, not from the sheet. With startRow 5, rows 5
                // and 7 get (192,192,192) and row 6 gets white.
                if ((row - startRow) % 2 == 0)
                {
                    style.BackgroundColor = System.Drawing.Color.FromArgb(192, 192, 192);
                    _lastDetailWasWhite = false;
                }
                else
                {
                    style.BackgroundColor = System.Drawing.Color.White;
                    _lastDetailWasWhite = true;
                }
                style.BorderBottom.Style = AthenaBorderStyles.None;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }
        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat) == true)
            {
                // Takes the opposite of the last detail row so the totals row continues the
                // alternation. With detail rows 5..7, row 7 was (192,192,192), so the totals row
                // turns white. Before any detail call the field is false, so totals are white.
                if (_lastDetailWasWhite == true)
                {
                    style.BackgroundColor = System.Drawing.Color.FromArgb(192, 192, 192);
                }
                else
                {
                    style.BackgroundColor = System.Drawing.Color.White;
                }
                style.BorderBottom.Style = AthenaBorderStyles.None;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }
        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // Left, right and medium top/bottom edges in (0,128,128) frame the whole range from
            // startRow to endRow.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn, endRow, endColumn), SelectBorderTypes.Left, System.Drawing.Color.FromArgb(0, 128, 128));
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn, endRow, endColumn), SelectBorderTypes.Right, System.Drawing.Color.FromArgb(0, 128, 128));
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn, endRow, endColumn), SelectBorderTypes.TopBottom, System.Drawing.Color.FromArgb(0, 128, 128), AthenaBorderWidths.Medium);


            if ((isShowingHeaders == true) || (isShowingCaptions == true))
            {
                // offset starts at -1 and gains one for each heading block shown. With both shown
                // it becomes 1, so the black line goes under startRow+1; with one shown it is 0,
                // so the line goes under startRow.
                int offset = -1;
                if (isShowingCaptions == true)
                {
                    offset++;
                }
                if (isShowingHeaders == true)
                {
                    offset++;
                }

                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + offset, startColumn, startRow + offset, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.Black);
            }
            else
            {
                // With neither headers nor captions shown, the bottom border of the row just above
                // startRow is set to None.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn), SelectBorderTypes.None);

            }

        }

    }
}
