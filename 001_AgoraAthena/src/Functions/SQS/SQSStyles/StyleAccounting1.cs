/*
 * Formats an SQS report block in an accounting look. Header and caption cells are right-aligned
 * (Far) and set in bold italic gray text, each part gated by its own style option. Detail and
 * totals cells are left unchanged. ApplyFinalBorders draws one bottom line under the last
 * header/caption row, using SetBorder with no colour or width given.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{

    using System.Drawing;

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;

    internal class StyleAccounting1
    {
        /// <summary>
        /// Headers and captions get the same code twice, so a change to one must be copied to the
        /// other to keep them alike.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }

            //
            // Font
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                // RGB 128,128,128 gives a mid-gray text.
                font.Color = Color.FromArgb(128, 128, 128);
                font.IsBold = true;
            }
        }

        /// <summary>
        /// Duplicates ApplyHeaderFormatting line for line instead of calling it.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }

            //
            // Font
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                font.Color = Color.FromArgb(128, 128, 128);
                font.IsBold = true;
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
            if (isShowingHeaders || isShowingCaptions)
            {
                // Starts at -1 and rises once per shown section, giving the last header/caption
                // row: startRow+1 with both, startRow with one.
                int maxOffset = -1;

                if (isShowingCaptions) maxOffset++;
                if (isShowingHeaders) maxOffset++;

                // Only the range and side are passed, so colour and width are whatever this
                // SetBorder overload uses.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + maxOffset, startColumn, startRow + maxOffset, endColumn),
                   SelectBorderTypes.Bottom);
            }
        }
    }
}
#pragma warning restore 1591
