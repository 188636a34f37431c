/*
 * Formats an SQS report block with white italic centered header and caption text on a purple
 * (128,0,128) fill. Each part is gated by its own style option, and detail and totals cells are
 * left unchanged. Headers drop their right and bottom borders under the pattern option, while
 * captions keep a thin black underline when the border option is on. ApplyFinalBorders adds medium
 * black rules, under the last row always and above the block when headers or captions are shown.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{

    using System.Drawing;

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;

    internal class StyleClassic2
    {
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font,ref string numFormat)
        {
            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                // White text relies on the purple fill for contrast; with the pattern option off
                // the text stays white on whatever fill the cell had.
                font.Color = Color.White;
            }

            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }

            //
            // Pattern
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                // Header cells lose their right and bottom lines so the purple band shows
                // unbroken.
                style.BackgroundColor = Color.FromArgb(128, 0, 128);
                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        /// <summary>
        /// Differs from ApplyHeaderFormatting: captions also honour the border option, and their
        /// pattern block leaves the bottom border alone.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                font.Color = Color.White;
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
                // This runs before the pattern block, and that block clears only the right border,
                // so the black underline survives when both options are on.
                style.BorderBottom.Color = Color.Black;
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
            }

            //
            // Pattern
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb(128, 0, 128);
                // Only the right border is cleared here; clearing the bottom as headers do would
                // remove the underline set above.
                style.BorderRight.Style = AthenaBorderStyles.None;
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
            // Always drawn, whether or not headers, captions or totals are shown.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, endRow, startColumn, endRow, endColumn), 
                SelectBorderTypes.Bottom, Color.Black, AthenaBorderWidths.Medium);

            if (isShowingCaptions || isShowingHeaders)
            {
                // Set on the row just above the block, so it forms the top edge above the purple
                // header band.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn),
                    SelectBorderTypes.Bottom, Color.Black, AthenaBorderWidths.Medium);
            }          
        }      
    }
}
#pragma warning restore 1591
