/*
 * Formats an SQS report block in a plain ruled style. Header and caption cells are set in centered
 * italic text and, when the border option is on, get a thin black bottom line. Detail and totals
 * cells are not changed. ApplyFinalBorders frames the block with medium black rules, one under the
 * last row always and one on the row above the block when headers or captions are shown.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{

    using System.Drawing;

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;

    internal class StyleClassic1
    {
        /// <summary>
        /// Each of the three options is gated on its own, so the underline can be kept while italic
        /// or centering are turned off.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
            }

            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }

            //
            // Border
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat))
            {
                // All three border parts are set, so the line does not depend on the incoming
                // border style.
                style.BorderBottom.Color = Color.Black;
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
            }
        }

        /// <summary>
        /// Captions get the same font, alignment and underline as headers, written out again rather
        /// than by a call.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
            }

            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }

            //
            // Border
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat))
            {
                style.BorderBottom.Color = Color.Black;
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
            }
        }

        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
        }

        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn,
           bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // Drawn in every case, even when no header or caption row is shown.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, endRow, startColumn, endRow, endColumn),
               SelectBorderTypes.Bottom, Color.Black, AthenaBorderWidths.Medium);

            // The top rule appears only with headers or captions, so a block of detail rows alone
            // has a bottom rule and no top rule.
            if (isShowingCaptions || isShowingHeaders)
            {
                // Set as the bottom border of the row above the block so that the line runs along
                // the top edge of the first header row.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn),
                   SelectBorderTypes.Bottom, Color.Black, AthenaBorderWidths.Medium);
            }
        }
    }
}
#pragma warning restore 1591
