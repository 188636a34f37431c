/*
 * Supplies the simplest report style. Header and caption cells get bold, centred text and a thin
 * black bottom border, with each part gated by its own settings flag. Detail and totals cells are
 * left untouched. ApplyFinalBorders draws a medium black rule under the last row and, when any
 * heading row is shown, under the row just above startRow. The class keeps no state, so its
 * methods can be called in any order.
 */
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;

namespace Agora.Athena.Functions.SQS.SQSStyles
{
    internal class StyleSimple
    {
        /// <summary>
        /// Each of the three options is checked on its own; if none is enabled, the style and font
        /// are returned as given.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat) == true)
            {
                font.IsBold = true;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat) == true)
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            // Colour, style and width are all set, so the line looks the same whatever bottom
            // border the incoming style already had.
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat) == true)
            {
                style.BorderBottom.Color = System.Drawing.Color.Black;
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
            }
        }

        /// <summary>
        /// Repeats the steps of ApplyHeaderFormatting instead of calling it, so a change to one
        /// must be copied to the other to keep heading and caption rows alike.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat) == true)
            {
                font.IsBold = true;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat) == true)
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat) == true)
            {
                style.BorderBottom.Color = System.Drawing.Color.Black;
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
            }
        }

        /// <summary>
        /// Detail rows are left exactly as they come.
        /// </summary>
        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
        }
        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
        }
        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, endRow, startColumn, endRow, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.Black, AthenaBorderWidths.Medium);
            // Either heading block is enough to draw the rule on startRow - 1; with neither shown,
            // only the rule under endRow is drawn.
            if ((isShowingCaptions == true) || (isShowingHeaders == true))
            {
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.Black, AthenaBorderWidths.Medium);
            }
        }

    }
}
