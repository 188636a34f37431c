/*
 * Formats an SQS report block in a raised, three-dimensional look. When the pattern option is on,
 * header, caption, detail and totals cells all get a light gray (192,192,192) fill, and headers
 * and captions are also centered and set in bold purple text. Each Apply...Formatting method
 * changes only the style and font passed by ref, and each change is gated by settings.ApplyStyle
 * for its own option. ApplyFinalBorders then draws on whole worksheet ranges from the block's
 * bounds. It puts white lines on the bottom and right edges and gray lines on the top and left
 * edges, then turns that shading around for the header and caption rows.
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

    internal class Style3D1
   {
      /// <summary>
      /// Alignment, font and pattern are checked independently, so any mix of the three options can
      /// be on; with all three off the style and font come back unchanged.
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
         //
         if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyFontFormat))
         {
            font.IsBold = true;
            // RGB 128,0,128 gives a purple header text.
            font.Color = Color.FromArgb(128, 0, 128);
         }

         //
         // Pattern
         //
         if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
         {
            style.BackgroundColor = Color.FromArgb(192, 192, 192);
            // The cell's own right and bottom lines are switched off so that the edges come only
            // from the range borders set in ApplyFinalBorders.
            style.BorderRight.Style = AthenaBorderStyles.None;
            style.BorderBottom.Style = AthenaBorderStyles.None;
         }
      }

      public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat)
      {
         // Captions look exactly like headers, so any change to ApplyHeaderFormatting changes
         // both.
         ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
      }

      /// <summary>
      /// Detail rows share the gray fill but keep whatever font and alignment they arrive with.
      /// </summary>
      public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency, int row, int startRow, int endRow)
      {
         //
         // Pattern
         //
         if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
         {
            style.BackgroundColor = Color.FromArgb(192, 192, 192);
            style.BorderRight.Style = AthenaBorderStyles.None;
            style.BorderBottom.Style = AthenaBorderStyles.None;
         }
      }

      /// <summary>
      /// Totals rows get the same fill and cleared borders as detail rows and no font change.
      /// </summary>
      public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, ref AthenaStyle style, ref AthenaFont font, ref string numFormat, bool isCurrency)
      {
         //
         // Pattern
         if (settings.ApplyStyle(AthenaSQSReportStyleOptions.ApplyPatternFormat))
         {
            style.BackgroundColor = Color.FromArgb(192, 192, 192);
            style.BorderRight.Style = AthenaBorderStyles.None;
            style.BorderBottom.Style = AthenaBorderStyles.None;
         }
      }

      public static void ApplyFinalBorders(AthenaWorksheet sheet, int startRow, int startColumn, int endRow, int endColumn,
         bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
      {
         // Outer frame: a white right edge down the last column, then a white bottom edge along
         // the last row, form the light sides of the bevel.
         sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, endColumn, endRow, endColumn),
            SelectBorderTypes.Right, System.Drawing.Color.White, AthenaBorderWidths.Thin);

         sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, endRow, startColumn, endRow, endColumn),
            SelectBorderTypes.Bottom, System.Drawing.Color.White, AthenaBorderWidths.Thin);

         // The gray top and left edges are set on the neighbouring cells, as the right border of
         // the column just left of the block and the bottom border of the row just above it.
         sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn - 1, endRow, startColumn - 1),
            SelectBorderTypes.Right, Color.FromArgb(128, 128, 128), AthenaBorderWidths.Thin);

         sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn),
            SelectBorderTypes.Bottom, Color.FromArgb(128, 128, 128), AthenaBorderWidths.Thin);

         if (isShowingHeaders || isShowingCaptions)
         {
            // Starts at -1 so that it ends as the offset of the last header/caption row: with both
            // shown it is 1 (rows startRow..startRow+1), with only one shown it is 0 (startRow
            // only).
            int maxOffset = -1;

            if (isShowingCaptions) maxOffset++;
            if (isShowingHeaders) maxOffset++;

            // Over the header/caption rows the shading is inverted, with gray bottom and right
            // lines on every cell; for those rows this replaces the white right edge set at the
            // start.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn, startRow + maxOffset, endColumn),
               SelectBorderTypes.Bottom, Color.FromArgb(128, 128, 128), AthenaBorderWidths.Thin);

            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn, startRow + maxOffset, endColumn),
               SelectBorderTypes.Right, Color.FromArgb(128, 128, 128), AthenaBorderWidths.Thin);

            // Order matters here: this overwrites the gray line set on the row above at the start
            // of the method with white. The next call does the same for the left neighbour, but
            // only beside the header rows, so detail rows keep their gray left edge.
            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow - 1, startColumn, startRow - 1, endColumn),
               SelectBorderTypes.Bottom, Color.White, AthenaBorderWidths.Thin);

            sheet.FormatManagerProvider.FormatManager.SetBorder(new AthenaRange(sheet.SheetID, startRow, startColumn - 1, startRow + maxOffset, startColumn - 1),
               SelectBorderTypes.Right, Color.White, AthenaBorderWidths.Thin);
         }
      }
   }

}
#pragma warning restore 1591
