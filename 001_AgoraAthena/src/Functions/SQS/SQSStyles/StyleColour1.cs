/*
 * Formats a report block in black and teal. Header and caption rows get centred white bold italic
 * text on black, and detail and total rows get white text on teal (RGB 0,128,128). The four
 * section methods edit the style and font passed by reference, and each step is gated by
 * settings.ApplyStyle for its option. ApplyFinalBorders then works on the worksheet itself: it
 * clears the borders of the body rows between the top rows and totals, draws a cyan line under
 * every body row, and finishes with a medium teal outline round the whole block.
 */
namespace Agora.Athena.Functions.SQS.SQSStyles
{
    using System.Drawing;
    using Agora.Athena.Datasources;
    using Agora.Athena.Formatting;

    internal class StyleColour1
    {
        #region Methods (5) 

        // Public Methods (5) 

        public static void ApplyHeaderFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            if ( settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsBold = true;
                font.IsItalic = true;
                font.Color = Color.White;
            }
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.Black;
                
                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        /// <summary>
        /// Has the same effect as ApplyHeaderFormatting but repeats its code rather than calling
        /// it, so the two must be edited together to keep caption and header rows alike.
        /// </summary>
        public static void ApplyCaptionsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsBold = true;
                font.IsItalic = true;
                font.Color = Color.White;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.Black;

                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        /// <summary>
        /// Only the font colour and fill are set, and borders stay as the incoming style has them.
        /// The totals row, by contrast, also clears its right border.
        /// </summary>
        public static void ApplyDetailFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.White;
            }

            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb (0,128,128);
            }
        }

        public static void ApplyTotalsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.White;
            }

            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb (0,128,128);
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // Set inner borders to none
            int s = startRow + (isShowingHeaders?1:0) + (isShowingCaptions?1:0);
            // s skips the header and caption rows and e drops the totals row, so s to e covers
            // only the body. For example, startRow 3 with both top rows shown and endRow 10 with
            // totals shown gives rows 5 to 9.
            int e = endRow - (isShowingTotals?1:0);
            sheet.FormatManagerProvider.FormatManager.SetBorder(
                new AthenaRange(sheet.SheetID, s, startColumn, e, endColumn),
                SelectBorderTypes.None);

            // Set inner horizontal lines
            for (int row = s; row <= e; row++)
            {
                // Runs once per body row and gives each its own cyan (RGB 0,255,255) bottom line.
                // When s is greater than e, as with no body rows, the loop draws nothing.
                sheet.FormatManagerProvider.FormatManager.SetBorder(
                    new AthenaRange(sheet.SheetID, row, startColumn, row, endColumn),
                    SelectBorderTypes.Bottom,
                    Color.FromArgb(0,255,255));
            }
          
            // Applied after the row lines. When totals are hidden, e equals endRow, so the medium
            // teal outline is laid over the last body row's cyan bottom line.
            sheet.FormatManagerProvider.FormatManager.SetBorder(
                new AthenaRange( sheet.SheetID, startRow, startColumn, endRow, endColumn),
                SelectBorderTypes.Outline, 
                Color.FromArgb(0,128,128), 
                AthenaBorderWidths.Medium);
        }

        #endregion Methods 
    }
}
