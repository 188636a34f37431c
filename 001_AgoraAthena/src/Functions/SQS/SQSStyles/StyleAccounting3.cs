/*
 * Formats an SQS report block in an accounting look with right-aligned (Far) italic header and
 * caption text. Each part is gated by its own style option, and detail and totals cells are left
 * unchanged. ApplyFinalBorders draws a single medium navy (0,0,128) line under the last
 * header/caption row and nothing when neither is shown.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{

    using System.Drawing;

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;

    internal class StyleAccounting3
    {
        /// <summary>
        /// Italic is the only font change; colour and weight are left as they arrive.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }

            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
            }
        }

        /// <summary>
        /// Same code as ApplyHeaderFormatting, kept separately rather than by a call.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }

            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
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
                // Counts from -1 so that startRow + newOffset is the last header/caption row:
                // startRow+1 when both are shown, startRow when only one is.
                int newOffset = -1;
                if (isShowingCaptions) newOffset++;
                if (isShowingHeaders) newOffset++;

                // Underlines every column from startColumn to endColumn of that row, whether the
                // cells hold text or not.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + newOffset, startColumn, startRow + newOffset, endColumn),
                   SelectBorderTypes.Bottom, Color.FromArgb(0, 0, 128), AthenaBorderWidths.Medium);
            }
        }
    }
}
#pragma warning restore 1591
