/*
 * Supplies a report style with (0,128,128) header and caption fills and bold white text. Detail
 * rows are banded in pairs: two rows of (204,255,204), then two white, counted from startRow.
 * ApplyDetailFormatting stores in the static _shouldBeWhite field the colour the next row in that
 * pattern would get. ApplyTotalsFormatting uses that value, so totals must follow the detail rows
 * and then read as one more band row. ApplyFinalBorders only adds a medium (128,128,128) bottom
 * border over the range.
 */
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;

namespace Agora.Athena.Functions.SQS.SQSStyles
{
    //Teal Header
    internal class StyleList2
    {
        /// <summary>
        /// Static, so it is shared across reports and keeps its value between calls; it stays false
        /// until a detail row sets it.
        /// </summary>
        static bool _shouldBeWhite = false;

        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat) == true)
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat) == true)
            {
                font.IsBold = true;
                font.Color = System.Drawing.Color.White;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat) == true)
            {
                style.BackgroundColor = System.Drawing.Color.FromArgb(0, 128, 128);
                style.BorderBottom.Style = AthenaBorderStyles.None;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
        }
        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat) == true)
            {
                // Within each block of four rows, offsets 0 and 1 are green and offsets 2 and 3
                // are white.
                if ((row - startRow) % 4 < 2)
                {
                    style.BackgroundColor = System.Drawing.Color.FromArgb(204, 255, 204);
                    // Records the colour of the next offset: after offset 0 the next row is still
                    // green, and after offset 1 it is white.
                    if ((row - startRow) % 4 == 1)
                    {
                        _shouldBeWhite = true;
                    }
                    else
                    {
                        _shouldBeWhite = false;
                    }
                }
                else
                {
                    style.BackgroundColor = System.Drawing.Color.White;
                    // After offset 2 the next row is still white; after offset 3 the pattern wraps
                    // back to green.
                    if ((row - startRow) % 4 == 3)
                    {
                        _shouldBeWhite = false;
                    }
                    else
                    {
                        _shouldBeWhite = true;
                    }
                }
            }
        }
        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            // This method does not check the settings flags. Example: detail rows 10..14 end at
            // offset 4, and 4 % 4 = 0, so _shouldBeWhite is false and the totals row turns green,
            // as offset 5 would.
            if (_shouldBeWhite == true)
            {
                style.BackgroundColor = System.Drawing.Color.White;
            }
            else
            {
                style.BackgroundColor = System.Drawing.Color.FromArgb(204, 255, 204);
            }
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // Draws one medium (128,128,128) bottom border over the range from startRow to endRow;
            // no side or top lines are drawn.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn, endRow, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.FromArgb(128, 128, 128), AthenaBorderWidths.Medium);
        }

    }
}
