/*
 * Formats an SQS report block with centered header and caption text and no other cell styling;
 * detail and totals cells are left unchanged. ApplyFinalBorders underlines header and caption
 * cells one at a time, and only those whose cell reports IsBlankFormula as false, so such cells
 * stay without a line. It treats the header row as startRow and the caption row as the row
 * directly below it, or as startRow when headers are off.
 */
#pragma warning disable 1591

namespace Agora.Athena.Functions.SQS.SQSStyles
{

    using Agora.Common;
    using Agora.Athena.Datasources;
    using static Agora.Athena.AthenaFunctions;
    using Agora.Athena.Formatting;

    internal class StyleAccounting4
    {
        /// <summary>
        /// Only the alignment option is honoured; font, pattern and border options change nothing
        /// here.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
            }
        } 
        
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
        {
            //
            // Alignment
            if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyAlignmentFormat))
            {
                style.HorizontalAlignment = AthenaAlignments.Center;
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
            // Counts the rows used by headers so the caption row can be found: with startRow 5,
            // headers are on row 5 and captions on row 6, or captions on row 5 when headers are
            // off.
            int offset = 0;
            if (isShowingHeaders)
            {
                // Inclusive bounds, so a one-column block (startColumn equal to endColumn) still
                // gets its cell checked.
                for (int c = startColumn; c <= endColumn; c++)
                {
                    if (!sheet.GetCellAt(startRow, c).IsBlankFormula)
                    {
                        // A single-cell range with no colour or width, so those come from this
                        // SetBorder overload.
                        sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, c), SelectBorderTypes.Bottom);
                    }
                }
                // Increments once, after the loop, whatever the number of cells underlined.
                offset++;
            }

            if (isShowingCaptions)
            {
                for (int c = startColumn; c <= endColumn; c++)
                {
                    // Reads the cell at the caption row, which moves down one when headers are
                    // shown.
                    if (!sheet.GetCellAt(startRow + offset, c).IsBlankFormula)
                    {
                        sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow + offset, c), SelectBorderTypes.Bottom);
                    }
                }
            }

        }
    }
}
#pragma warning restore 1591
