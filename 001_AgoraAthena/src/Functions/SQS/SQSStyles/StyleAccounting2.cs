/*
 * Formats an SQS report block in an accounting look that relies on rules rather than cell styling.
 * The only cell change is right (Far) alignment of header and caption text, and detail and totals
 * cells are left alone. ApplyFinalBorders draws purple lines: a medium one above the block and a
 * plain one under the header rows when either is shown, plus a medium one under the last row in
 * every case.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{

    using System.Drawing;

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;

    internal class StyleAccounting2
    {
        /// <summary>
        /// Only alignment is applied; font and pattern options have no effect in this style.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }
        }

        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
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
            if (isShowingCaptions || isShowingHeaders)
            {
                // Set as the bottom border of the row just above the block, so the line sits on
                // the top edge of the first header row.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn),
                   SelectBorderTypes.Bottom, Color.FromArgb(128, 0, 128), AthenaBorderWidths.Medium);

                // Counts from -1 so that startRow + newOffset is the last header/caption row, e.g.
                // startRow 4 with both shown gives row 5.
                int newOffset = -1;
                if (isShowingCaptions) newOffset++;
                if (isShowingHeaders) newOffset++;

                // No width is passed here, so this underline uses the SetBorder default rather
                // than the medium width of the outer lines.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + newOffset, startColumn, startRow + newOffset, endColumn),
                   SelectBorderTypes.Bottom, Color.FromArgb(128, 0, 128));
            }

            // Drawn even when no headers or captions are shown, so every block gets a closing line
            // under endRow.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, endRow, startColumn, endRow, endColumn),
               SelectBorderTypes.Bottom, Color.FromArgb(128, 0, 128), AthenaBorderWidths.Medium);
        }
    }
}
#pragma warning restore 1591
