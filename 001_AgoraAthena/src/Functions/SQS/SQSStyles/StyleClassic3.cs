/*
 * Sets the fonts, alignment, fill and cell borders of a report block in one fixed look. Header and
 * caption rows get white bold italic text on navy (RGB 0,0,128), and detail and total rows get
 * navy text on silver (RGB 192,192,192). Each step in the four section methods runs only when
 * settings.ApplyStyle returns true for its option, so font, alignment, pattern and border changes
 * are switched separately. The section methods change only the style and font passed by reference,
 * while ApplyFinalBorders writes borders straight onto a worksheet range through its format
 * manager.
 */
namespace Agora.Athena.Functions.SQS.SQSStyles
{
    using System.Drawing;
    using Agora.Athena.Datasources;
    using Agora.Athena.Formatting;

    internal class StyleClassic3
    {
        #region Methods (5) 

        // Public Methods (5) 

        public static void ApplyHeaderFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                font.IsBold = true;
                font.Color = Color.White;
            }
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                // The fill is set together with cleared right and bottom borders, which leaves the
                // filled header cells without grid lines between them.
                style.BackgroundColor = Color.FromArgb (0,0,128);

                style.BorderRight.Style = AthenaBorderStyles.None;
                style.BorderBottom.Style = AthenaBorderStyles.None;
            }
        }

        /// <summary>
        /// Differs from ApplyHeaderFormatting only in the bottom border. The pattern step leaves it
        /// alone, and when the border option is on, a thin solid black line is drawn there instead.
        /// </summary>
        public static void ApplyCaptionsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.IsItalic = true;
                font.IsBold = true;
                font.Color = Color.White;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Far;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb(0, 0, 128);

                style.BorderRight.Style = AthenaBorderStyles.None;
            }
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyBorderFormat))
            {
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Color = Color.Black;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
            }

        }

        /// <summary>
        /// Detail and total rows get identical treatment in this style. Neither touches alignment
        /// or bold and italic, so those keep whatever the incoming style and font carry.
        /// </summary>
        public static void ApplyDetailFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            if ( settings.ApplyStyle( AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.FromArgb (0,0,128);
            }

            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb (192,192,192);
                style.BorderBottom.Style = AthenaBorderStyles.None;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyTotalsFormatting( AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.FromArgb(0,0,128);
            }

            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb(192, 192, 192);
                style.BorderBottom.Style = AthenaBorderStyles.None;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn, bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // A medium black outline goes around the whole block, from startRow and startColumn to
            // endRow and endColumn, whichever sections are shown.
            sheet.FormatManagerProvider.FormatManager.SetBorder(
                new AthenaRange( sheet.SheetID, startRow, startColumn, endRow, endColumn),
                SelectBorderTypes.Outline, Color.Black, AthenaBorderWidths.Medium);

            // With neither headers nor captions there are no top rows, so a thin silver bottom
            // border is put on the row just above the block. For example, startRow 5 gives row 4,
            // across startColumn to endColumn.
            if (isShowingCaptions == false && isShowingHeaders == false)
            {
                sheet.FormatManagerProvider.FormatManager.SetBorder(
                    new AthenaRange(sheet.SheetID, startRow-1, startColumn, startRow-1, endColumn),
                    SelectBorderTypes.Bottom,
                    Color.FromArgb(192, 192, 192),AthenaBorderWidths.Thin);
            }

        }

        #endregion Methods 
    }
}
