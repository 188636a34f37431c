/*
 * Formats an SQS report block in a flat gray style with alternating row lines. Headers and
 * captions are centered, bold and black, and every section gets a light gray fill when the pattern
 * option is on. Detail rows get a thin bottom line that alternates white and gray. The totals row
 * continues that alternation through the static _ShouldBeWhite field, which ApplyDetailFormatting
 * writes and ApplyTotalsFormatting reads. Totals must therefore be formatted after the last detail
 * row, and because the field is static it is shared by every block formatted with this class.
 * ApplyFinalBorders adds one gray line under the header rows.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{
    using System.Drawing;

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;
    using Agora.Gateway;

    internal class Style3D2
    {
        /// <summary>
        /// Each option is gated on its own; pattern clears the right and bottom borders of header
        /// cells, so their underline comes from ApplyFinalBorders.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }

            //
            // Font
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
            {
                font.Color = Color.Black;
                font.IsBold = true;
            }

            //
            // Pattern
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb(192, 192, 192);
                style.BorderBottom.Style = AthenaBorderStyles.None;
                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            // Captions reuse the header formatting unchanged.
            ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
        }

        /// <summary>
        /// Holds the bottom-line colour the row after the last formatted detail row should get. It
        /// starts true and is only written when the pattern option is on, so otherwise totals read
        /// whatever value an earlier call left behind.
        /// </summary>
        private static bool _ShouldBeWhite = true;
        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
        {
            //
            // Pattern
            //
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb(192, 192, 192);
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
                // Parity is measured from startRow, not from the sheet: with startRow 10, rows 10
                // and 12 get white and rows 11 and 13 get gray. A row above startRow gives a
                // negative remainder in C# (-1 for row 9) and falls to the gray branch.
                if ((row - startRow) % 2 == 0)
                {
                    style.BorderBottom.Color = Color.White;
                    // Records the opposite colour for the following row: a white line now means
                    // gray comes next.
                    _ShouldBeWhite = false;
                }
                else
                {
                    style.BorderBottom.Color = Color.FromArgb(128, 128, 128);
                    _ShouldBeWhite = true;
                }

                style.BorderRight.Style = AthenaBorderStyles.None;
            }
        }

        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
        {
            //
            // Pattern
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
            {
                style.BackgroundColor = Color.FromArgb(192, 192, 192);
                style.BorderBottom.Style = AthenaBorderStyles.Solid;
                style.BorderBottom.Width = AthenaBorderWidths.Thin;
                style.BorderRight.Style = AthenaBorderStyles.None;

                // Continues the stripe: after detail rows 10 to 13 the last was gray, so the flag
                // is true and totals get a white line; if the details ended on row 12, totals get
                // gray.
                if (_ShouldBeWhite)
                {
                    style.BorderBottom.Color = Color.White;
                }
                else
                {
                    style.BorderBottom.Color = Color.FromArgb(128, 128, 128);
                }
            }
        }

        public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn,
           bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            if (isShowingHeaders || isShowingCaptions)
            {
                // Starts at -1 so that startRow + maxOffset is the last header/caption row: row
                // startRow+1 when both are shown, startRow when only one is.
                int maxOffset = -1;

                if (isShowingCaptions) maxOffset++;
                if (isShowingHeaders) maxOffset++;

                // This overload passes a colour but no width, so the width is left to SetBorder.
                sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + maxOffset, startColumn, startRow + maxOffset, endColumn),
                   SelectBorderTypes.Bottom, Color.FromArgb(128, 128, 128));
            }
        }
    }
}
#pragma warning restore 1591
