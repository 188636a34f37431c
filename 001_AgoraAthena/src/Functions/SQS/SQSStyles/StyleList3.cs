/*
 * Supplies a plain report style. Headers and captions get centred, bold (0,0,128) text with no
 * fill, detail rows only recolour their bottom border to (128,128,128), and totals are left as
 * they come. ApplyFinalBorders supplies the structure: medium grey horizontal rules above and
 * under the heading rows and under the last row. None of the methods keep state, so the call order
 * does not matter here.
 */
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;

namespace Agora.Athena.Functions.SQS.SQSStyles
{
    internal class StyleList3
    {
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat) == true)
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat) == true)
            {
                font.Color = System.Drawing.Color.FromArgb(0, 0, 128);
                font.IsBold = true;
            }
        }

        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
        }

        /// <summary>
        /// Only the bottom border's colour changes; its style and width stay whatever the incoming
        /// style had.
        /// </summary>
        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat) == true)
            {
                style.BorderBottom.Color = System.Drawing.Color.FromArgb(128,128,128);
            }
        }
        /// <summary>
        /// Totals rows keep the formatting they arrive with.
        /// </summary>
        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
        }
        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // Draws a rule under the row just above startRow, but only when headers are shown.
            if (isShowingHeaders == true)
            {
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.FromArgb(128, 128, 128), AthenaBorderWidths.Medium);
            }

            if ((isShowingHeaders == true) || (isShowingCaptions == true))
            {
                // Same offset rule as the teal border style: -1 plus one for each heading block
                // shown. That puts the line under startRow+1 when both are shown and under
                // startRow when one is.
                int offset = -1;
                if (isShowingCaptions == true)
                {
                    offset++;
                }
                if (isShowingHeaders == true)
                {
                    offset++;
                }

                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + offset, startColumn, startRow + offset, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.FromArgb(128, 128, 128), AthenaBorderWidths.Medium);
            }

            // The closing rule under endRow is drawn whatever the heading flags are.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, endRow, startColumn, endRow, endColumn), SelectBorderTypes.Bottom, System.Drawing.Color.FromArgb(128, 128, 128), AthenaBorderWidths.Medium);
        }

    }
}
