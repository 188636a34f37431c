/*
 * Formats a report block in white on black throughout. Header and caption rows get right-aligned
 * bold italic white text, and detail and total rows get plain white text, all on a black fill.
 * Every step is gated by settings.ApplyStyle for its option, and only the style and font passed by
 * reference are changed. ApplyFinalBorders works on the worksheet and removes every border across
 * the block's range.
 */
namespace Agora.Athena.Functions.SQS.SQSStyles
{
    using System.Drawing;
    using Agora.Athena.Datasources;
    using Agora.Athena.Formatting;

    internal class StyleColour3
    {
        #region Methods (5) 

        // Public Methods (5) 

        public static void ApplyHeaderFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                font.IsBold = true;
                font.Color = Color.White;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                // Header rows clear only their right border, so any bottom border they carry
                // stays. Detail rows clear both.
                style.BackgroundColor = Color.Black;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyCaptionsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            // Delegating here keeps caption rows identical to header rows.
            ApplyHeaderFormatting ( settings, ref style, ref font, ref numFormat);
        }

        public static void ApplyDetailFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.White;
            }

            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.Black;
                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyTotalsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.White;
            }

            // Matches the detail pattern step except that the bottom border is kept.
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.Black;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // Clears every border over the block's full range, from the top rows through the
            // totals, and adds no outline.
            sheet.FormatManagerProvider.FormatManager.SetBorder(
                new AthenaRange( sheet.SheetID, startRow, startColumn, endRow, endColumn),
                SelectBorderTypes.None);
        }

        #endregion Methods 
    }
}
