/*
 * Produces the cell style and number-format string for each section of an SQS report (header,
 * captions, detail and totals) and applies closing borders, choosing a per-style class from the
 * report style enum. Every formatting method starts from the same baseline: thin, solid,
 * light-gray bottom and right borders, a black Arial font, and the "@" text format. The detail and
 * totals methods then pick a number format and right alignment from the field's data type. The
 * chosen style class receives the style, font and format by ref and may overwrite any of them.
 * Only after that is the font resolved through the format manager, so the stored font index
 * reflects the style class's changes.
 */
using System.Drawing;
using Agora.Athena.Datasources;
using Agora.Athena.Formatting;
using Agora.Athena.Options;
using Agora.Engine;
using LS_ALCHEMY_FIELD_VARTYPE = Agora.Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE;

namespace Agora.Athena.Functions.SQS.SQSStyles
{
    /// <summary>
    /// Holds no state; every member is static, so calls from any number of report builds do not
    /// share data through this class.
    /// </summary>
    public class StyleFactory
    {
        /// <summary>
        /// Header cells get no data-type handling: the format stays "@" unless the style class
        /// changes it, and the baseline font is 9 point.
        /// </summary>
        public static void ApplyHeaderFormatting(AthenaFunctionSQSReportSettings settings, AthenaFormatManager formatManager, out AthenaStyle style, out string numFormat)
        {
            // The out parameters are created fresh on every call, so callers never receive a style
            // shared with another cell.
            style = new AthenaStyle();
            style.BorderBottom.Color = Color.LightGray;
            style.BorderBottom.Style = AthenaBorderStyles.Solid;
            style.BorderBottom.Width = AthenaBorderWidths.Thin;

            style.BorderRight.Color = Color.LightGray;
            style.BorderRight.Style = AthenaBorderStyles.Solid;
            style.BorderRight.Width = AthenaBorderWidths.Thin;

            // The font is built locally and passed by ref below; the style only gets it as an
            // index at the end, so changing the font after the switch would not affect the result.
            AthenaFont font = new AthenaFont(new Font("Arial", 9, FontStyle.Regular), Color.Black);
            // "@" is the text format in Excel-style number formats, so a header value such as 2024
            // is shown as written rather than as a number.
            numFormat = "@";

            // A ReportStyle with no matching case falls through. The caller then gets the baseline
            // borders, 9 point Arial and "@" unchanged.
            switch (settings.ReportStyle)
            {
                case AthenaSQSReportStyles.Simple:
                    StyleSimple.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Classic1:
                    StyleClassic1.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Classic2:
                    StyleClassic2.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Classic3:
                    StyleClassic3.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting1:
                    StyleAccounting1.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting2:
                    StyleAccounting2.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting3:
                    StyleAccounting3.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting4:
                    StyleAccounting4.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Colour1:
                    StyleColour1.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Colour2:
                    StyleColour2.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Colour3:
                    StyleColour3.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.List1:
                    StyleList1.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.List2:
                    StyleList2.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.List3:
                    StyleList3.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects1:
                    Style3D1.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects2:
                    Style3D2.ApplyHeaderFormatting(settings, ref style, ref font, ref numFormat);
                    break;
            }

            // This must stay after the switch: the style classes may replace or alter the font,
            // and only the final font should be looked up. The style keeps whatever index Find
            // returns, not the font object.
            style.FontIndex = formatManager.Fonts.Find(font);
        }

        /// <summary>
        /// This follows the same steps as ApplyHeaderFormatting, but dispatches to each style
        /// class's caption method instead, so captions and headers can differ per style while
        /// sharing one baseline.
        /// </summary>
        public static void ApplyCaptionsFormatting(AthenaFunctionSQSReportSettings settings, AthenaFormatManager formatManager, out AthenaStyle style, out string numFormat)
        {
            style = new AthenaStyle();
            style.BorderBottom.Color = Color.LightGray;
            style.BorderBottom.Style = AthenaBorderStyles.Solid;
            style.BorderBottom.Width = AthenaBorderWidths.Thin;

            style.BorderRight.Color = Color.LightGray;
            style.BorderRight.Style = AthenaBorderStyles.Solid;
            style.BorderRight.Width = AthenaBorderWidths.Thin;

            // Captions use the same 9 point baseline as headers. Detail and totals start from 10
            // point instead.
            AthenaFont font = new AthenaFont(new Font("Arial", 9, FontStyle.Regular), Color.Black);
            numFormat = "@";

            // If the style is unmatched, captions keep the baseline, in the same way as headers.
            switch (settings.ReportStyle)
            {
                case AthenaSQSReportStyles.Simple:
                    StyleSimple.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Classic1:
                    StyleClassic1.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Classic2:
                    StyleClassic2.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Classic3:
                    StyleClassic3.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting1:
                    StyleAccounting1.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting2:
                    StyleAccounting2.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting3:
                    StyleAccounting3.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Accounting4:
                    StyleAccounting4.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Colour1:
                    StyleColour1.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Colour2:
                    StyleColour2.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.Colour3:
                    StyleColour3.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.List1:
                    StyleList1.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.List2:
                    StyleList2.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.List3:
                    StyleList3.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects1:
                    Style3D1.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects2:
                    Style3D2.ApplyCaptionsFormatting(settings, ref style, ref font, ref numFormat);
                    break;
            }

            // The font index is resolved last, for the same reason as in the header method.
            style.FontIndex = formatManager.Fonts.Find(font);
        }

        /// <summary>
        /// Formats one detail cell. row, startRow and endRow are not read here and are passed
        /// straight through to the style class. The data type decides the starting number format
        /// and alignment before the style class runs.
        /// </summary>
        public static void ApplyDetailFormatting(AthenaFunctionSQSReportSettings settings, AthenaFormatManager formatManager, AthenaOptions options,
            LS_ALCHEMY_FIELD_VARTYPE dataType, out AthenaStyle style, out string numFormat, int row, int startRow, int endRow)
        {
            style = new AthenaStyle();
            style.BorderBottom.Color = Color.LightGray;
            style.BorderBottom.Style = AthenaBorderStyles.Solid;
            style.BorderBottom.Width = AthenaBorderWidths.Thin;

            style.BorderRight.Color = Color.LightGray;
            style.BorderRight.Style = AthenaBorderStyles.Solid;
            style.BorderRight.Width = AthenaBorderWidths.Thin;

            // Detail text starts at 10 point, one point larger than headers and captions.
            AthenaFont font = new AthenaFont(new Font("Arial", 10, FontStyle.Regular), Color.Black);
            numFormat = "@";

            // Types not listed here, such as text fields, keep "@" and the default horizontal
            // alignment.
            switch (dataType)
            {
                case LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
                    // Only doubles depend on the report style at this stage. Percent, integer and
                    // date types use the options defaults whatever the report style is.
                    switch (settings.ReportStyle)
                    {
                        case AthenaSQSReportStyles.Accounting1:
                        case AthenaSQSReportStyles.Accounting2:
                        case AthenaSQSReportStyles.Accounting3:
                        case AthenaSQSReportStyles.Accounting4:
                            // This is a two-section format: positives use the first part and
                            // negatives the second, in parentheses. For example, 1234.5 shows as
                            // $1,234.50 and -1234.5 as ($1,234.50). The currency symbol here is
                            // fixed, not taken from options.
                            numFormat = "$#,##0.00;($#,##0.00)";
                            break;

                        // Every non-accounting style, including Simple and the Classic, Colour,
                        // List and 3D styles, gets the configurable default number format for
                        // doubles.
                        default: numFormat = options.DefaultNumberFormat; break;
                    }

                    // Far alignment is applied to each numeric, percent and date/time type in this
                    // switch. In a left-to-right sheet this puts the values against the right edge
                    // of the cell.
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                // Percentages always take the options percentage format here, even for accounting
                // styles; only the double case is style-sensitive.
                case LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT:
                    numFormat = options.DefaultPercentageFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                // Integers and longs share the default number format with non-accounting doubles,
                // so a change to DefaultNumberFormat affects both.
                case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER:
                case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG:
                    numFormat = options.DefaultNumberFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                // Date, date-time and time each map to their own options format in detail cells,
                // and all three are right-aligned.
                case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE:
                    numFormat = options.DefaultDateFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME:
                    numFormat = options.DefaultDateTimeFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME:
                    numFormat = options.DefaultTimeFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;
            }

            // This second switch runs after the type-based choices, so a style class sees the
            // format already chosen for the type and can override it. An unmatched style keeps the
            // type-based result.
            switch (settings.ReportStyle)
            {
                case AthenaSQSReportStyles.Simple:
                    // The boolean argument is true only for IS_DOUBLE. Percent, integer and long
                    // values pass false even though they are numeric, so a style class cannot tell
                    // them apart from text by this flag.
                    StyleSimple.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Classic1:
                    StyleClassic1.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Classic2:
                    StyleClassic2.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Classic3:
                    StyleClassic3.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Accounting1:
                    StyleAccounting1.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Accounting2:
                    StyleAccounting2.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Accounting3:
                    StyleAccounting3.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Accounting4:
                    StyleAccounting4.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Colour1:
                    StyleColour1.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Colour2:
                    StyleColour2.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.Colour3:
                    StyleColour3.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.List1:
                    StyleList1.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.List2:
                    StyleList2.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.List3:
                    StyleList3.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects1:
                    Style3D1.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects2:
                    Style3D2.ApplyDetailFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, row, startRow, endRow);
                    break;
            }

            // The font is resolved after the style class has run, so any font change the style
            // class makes to detail cells is what gets indexed.
            style.FontIndex = formatManager.Fonts.Find(font);
        }

        /// <summary>
        /// Formats one totals cell. It takes no row arguments, so style classes cannot vary totals
        /// by position the way detail cells can.
        /// </summary>
        public static void ApplyTotalsFormatting(AthenaFunctionSQSReportSettings settings, AthenaFormatManager formatManager, AthenaOptions options,
            LS_ALCHEMY_FIELD_VARTYPE dataType, out AthenaStyle style, out string numFormat)
        {
            // The font and style are created here in a different order from the other methods, but
            // the baseline is the same, at 10 point as for detail.
            AthenaFont font = new AthenaFont(new Font("Arial", 10, FontStyle.Regular), Color.Black);
            style = new AthenaStyle();
            numFormat = "@";

            style.BorderBottom.Color = Color.LightGray;
            style.BorderBottom.Style = AthenaBorderStyles.Solid;
            style.BorderBottom.Width = AthenaBorderWidths.Thin;

            style.BorderRight.Color = Color.LightGray;
            style.BorderRight.Style = AthenaBorderStyles.Solid;
            style.BorderRight.Width = AthenaBorderWidths.Thin;

            // This mirrors the detail type switch for doubles, percentages, integers and longs,
            // with the same accounting-format rule for doubles.
            switch (dataType)
            {
                case LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
                    switch (settings.ReportStyle)
                    {
                        case AthenaSQSReportStyles.Accounting1:
                        case AthenaSQSReportStyles.Accounting2:
                        case AthenaSQSReportStyles.Accounting3:
                        case AthenaSQSReportStyles.Accounting4:
                            // An accounting total of -50 therefore displays as ($50.00), matching
                            // the detail cells above it.
                            numFormat = "$#,##0.00;($#,##0.00)";
                            break;

                        default: numFormat = options.DefaultNumberFormat; break;
                    }

                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                case LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT:
                    numFormat = options.DefaultPercentageFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER:
                case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG:
                    numFormat = options.DefaultNumberFormat;
                    style.HorizontalAlignment = AthenaAlignments.Far;
                    break;

                // In totals, IS_DATETIME and IS_DATE both use DefaultDateTimeFormat and keep the
                // default alignment. IS_TIME has no case here, so it stays "@" unless the style
                // class changes it.
                case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME: numFormat = options.DefaultDateTimeFormat; break;
                case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE: numFormat = options.DefaultDateTimeFormat; break;
            }

            // The style-class pass runs after the type pass, as for detail cells, so the style
            // class has the final say over the format and font.
            switch (settings.ReportStyle)
            {
                case AthenaSQSReportStyles.Simple:
                    // As for detail cells, the flag is true only for IS_DOUBLE and false for every
                    // other data type.
                    StyleSimple.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Classic1:
                    StyleClassic1.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Classic2:
                    StyleClassic2.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Classic3:
                    StyleClassic3.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Accounting1:
                    StyleAccounting1.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Accounting2:
                    StyleAccounting2.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Accounting3:
                    StyleAccounting3.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Accounting4:
                    StyleAccounting4.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Colour1:
                    StyleColour1.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Colour2:
                    StyleColour2.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.Colour3:
                    StyleColour3.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.List1:
                    StyleList1.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.List2:
                    StyleList2.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.List3:
                    StyleList3.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects1:
                    Style3D1.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects2:
                    Style3D2.ApplyTotalsFormatting(settings, ref style, ref font, ref numFormat, dataType == LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE);
                    break;
            }

            // The font index is looked up last so that it covers any changes the style class made
            // to the totals font.
            style.FontIndex = formatManager.Fonts.Find(font);
        }

        /// <summary>
        /// Unlike the other methods, this one builds no style. It hands a whole rectangular range
        /// of the sheet, and which sections are shown, to the style class, which can then draw
        /// borders around the report's extent.
        /// </summary>
        public static void ApplyFinalBorders(AthenaWorksheet sheet, AthenaSQSReportStyles style, int startRow, int startColumn, int endRow, int endColumn,
            bool isShowingHeaders, bool isShowingCaptions, bool isShowingTotals)
        {
            // The style comes in as its own parameter rather than through settings. An unmatched
            // value does nothing, leaving the sheet as the per-cell styles left it.
            switch (style)
            {
                case AthenaSQSReportStyles.Simple:
                    StyleSimple.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Classic1:
                    StyleClassic1.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Classic2:
                    StyleClassic2.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Classic3:
                    StyleClassic3.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                
                case AthenaSQSReportStyles.Accounting1:
                    StyleAccounting1.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Accounting2:
                    StyleAccounting2.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Accounting3:
                    StyleAccounting3.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Accounting4:
                    StyleAccounting4.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;


                case AthenaSQSReportStyles.Colour1:
                    StyleColour1.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Colour2:
                    StyleColour2.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.Colour3:
                    StyleColour3.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;


                case AthenaSQSReportStyles.List1:
                    StyleList1.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.List2:
                    StyleList2.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.List3:
                    StyleList3.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;


                case AthenaSQSReportStyles.ThreeDEffects1:
                    Style3D1.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;

                case AthenaSQSReportStyles.ThreeDEffects2:
                    // The range bounds and visibility flags are passed on unchanged and in the
                    // same order for every style, so the style classes must all accept this same
                    // parameter list.
                    Style3D2.ApplyFinalBorders(sheet, startRow, startColumn, endRow, endColumn, isShowingHeaders, isShowingCaptions, isShowingTotals);
                    break;
            }
        }
    }
}
