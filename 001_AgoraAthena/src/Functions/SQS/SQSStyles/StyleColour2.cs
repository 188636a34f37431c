/*
 * Formats a report block in maroon and pale yellow. Header rows, and caption rows through
 * delegation, get right-aligned bold italic silver text on maroon (RGB 128,0,0). Detail and total
 * rows get only a pale yellow fill (RGB 255,255,128), and their font is left as passed in. Each
 * step runs only when settings.ApplyStyle allows its option, and ApplyFinalBorders draws a single
 * bottom line on the worksheet under the last top row of the block.
 */
namespace Agora.Athena.Functions.SQS.SQSStyles
{
    using System.Drawing;
    using Agora.Athena.Datasources;
    using Agora.Athena.Formatting;

    internal class StyleColour2
    {
        #region Methods (5) 

        // Public Methods (5) 

        public static void ApplyHeaderFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                font.IsBold = true;
                font.Color = Color.FromArgb (192,192,192);
            }
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb (128,0,0);
                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyCaptionsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            // Caption rows reuse the header look exactly, so any change to ApplyHeaderFormatting
            // changes captions too.
            ApplyHeaderFormatting( settings, ref style, ref font, ref numFormat);
        }

        public static void ApplyDetailFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            // The pattern step clears both the right and bottom borders here, while the totals row
            // clears only its right one.
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb (255,255,128);
                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyTotalsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb (255,255,128);
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            if (isShowingHeaders || isShowingCaptions)
            {
                // adj is the number of shown top rows minus one, which points at the last of them.
                // Both shown gives startRow+1, and either one alone gives startRow.
                int adj = -1;
                if (isShowingCaptions) adj++;
                if (isShowingHeaders) adj++;
                // Uses the overload with no colour or width, so the line takes whatever SetBorder
                // applies when none are given.
                sheet.FormatManagerProvider.FormatManager.SetBorder(
                    new AthenaRange(sheet.SheetID, startRow + adj, startColumn, startRow + adj, endColumn),
                    SelectBorderTypes.Bottom);     
            }
        }

        #endregion Methods 
    }
}
