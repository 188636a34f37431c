/*
 * Turns encoded summary-link and summary-report definitions, read from workbook formulas, into
 * quoted SQS query strings and marks the affected worksheet cells as query cells.
 * DecodeSQSLinksFromAgora reads a comma-coded header spread over the leading formula arguments and
 * builds filter and output items from it. It then writes an extra =SQSLink formula for each output
 * after the first and returns the query for the first. DecodeSQSReportsFromAgora finds the report
 * definition on a hidden builder sheet, reads it as setup entries, sizes the report block from the
 * cell's import buffer and returns the report query followed by three display flags. Both routes
 * resolve values through GetValue, which splices cell references or later formula arguments into
 * the quoted text. Both also need entries that change the latest filter or output to come after
 * the entry that created it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using Agora.Engine;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.Datasources;

namespace Agora.Athena.Functions.SQS
{
    /// <summary>
    /// Holds only static members; each decode call works from its arguments and the passed cell and
    /// keeps no state between calls.
    /// </summary>
    internal class AthenaAgoraQueryConvertor
    {
        #region Constants

        /// <summary>
        /// Name of the hidden sheet whose rows DecodeSQSReportsFromAgora scans; a row is found by a
        /// column-0 formula of "&gt;&gt;" followed by the report id.
        /// </summary>
        private const string AgoraHiddenXLBSheetName = "Ls_AgXLB_WorkbookFile";

        /// <summary>
        /// Header codes for filters: F= starts a new filter, while T= and K= set the upper bound
        /// and key of the filter added last, so they must follow an F=.
        /// </summary>
        private const string FilterCodeFrom = "F=";
        private const string FilterCodeTo = "T=";
        private const string FilterCodeKey = "K=";

        /// <summary>
        /// Header codes for outputs: E= starts a new output, while O= and X= fill in the key and
        /// scaling options of the output added last.
        /// </summary>
        private const string OutputCodeKey = "O=";
        private const string OutputCodeExtractMode = "E=";
        private const string OutputCodeExtendedOptions = "X=";

        /// <summary>
        /// M= sets Multiple on the latest output, C= replaces the target cell given to outputs
        /// started after it, and *= supplies the locked text.
        /// </summary>
        private const string OutputCodeMultiple = "M=";
        private const string OutputCodeTargetCellMode = "C=";
        private const string FormulaCodeLocked = "*=";

        private const string ProductVersionBuiltUnder = "V=";

        #endregion

        #region Protected

        /// <summary>
        /// Widens boxed int, short, float and double values to decimal and returns any other type
        /// as it is. value must not be null because GetType is called on it. A float or double that
        /// is NaN, infinite or beyond the decimal range makes the cast throw OverflowException.
        /// </summary>
        internal static object ProtectReturnValue(object value, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE dType)
        {
            if (value.GetType() == typeof(int)) { value = (decimal)(int)value; }
            else if (value.GetType() == typeof(short)) { value = (decimal)(short)value; }
            else if (value.GetType() == typeof(float)) { value = (decimal)(float)value; }
            else if (value.GetType() == typeof(double)) { value = (decimal)(double)value; }

            return value;
        }

        /// <summary>
        /// Maps a field type to its display name; single and double both give "Number", and any
        /// type not listed falls back to "String".
        /// </summary>
        internal static string ToDataTypeName(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE dType)
        {
            switch (dType)
            {
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG:
                    return "Integer";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
                    return "Number";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY:
                    return "Currency";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT:
                    return "Percent";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE:
                    return "Date";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME:
                    return "DateTime";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC:
                    return "DateTimeSec";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME:
                    return "Time";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC:
                    return "TimeSec";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING:
                    return "String";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CONDITION_FILTER_INCLUDE:
                    return "Include";
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CONDITION_FILTER_EXCLUDE:
                    return "Exclude";
                default:
                    return "String";
            }
        }

        /// <summary>
        /// Collapses field types into three return identities. All numeric kinds, currency and
        /// percent give Number, and every date or time kind gives Date. Everything else, including
        /// string and the include and exclude filter kinds, gives String.
        /// </summary>
        internal static Identities ToReturnType(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE dType)
        {
            switch (dType)
            {
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT:
                    return Identities.Number;
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME:
                case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC:
                    return Identities.Date;
                default:
                    return Identities.String;
            }
        }

        /// <summary>
        /// Decodes a summary-link formula: parameters is the raw argument list, cell is the cell
        /// holding the formula, and isDetailLink drops the SUMMARY_LINK mode line from every query
        /// built, including the ones written to other cells.
        /// </summary>
        public static string DecodeSQSLinksFromAgora(string parameters, AthenaCell cell, bool isDetailLink)
        {
            List<string> Parameters = FunctionBase.ResolveFunctionParameters(parameters);
            int i;

            // The first argument must be a quoted string beginning with "0, and anything else is
            // rejected before any parsing.
            if (Parameters.Count == 0) { throw new Exception("Invalid Agora Summary Link Query"); }
            if (!Parameters[0].StartsWith("\"") || !Parameters[0].EndsWith("\"")) { throw new Exception("Invalid Agora Summary Link Query"); }
            if (!Parameters[0].StartsWith("\"0,")) { throw new Exception("Invalid Agora Summary Link Query"); }

            int headerStringsCount = 0;
            // The number after "0, counts the header argument strings plus one. Example:
            // Parameters[0] = "0,3,... gives 3, reduced to 2 below, so Parameters[0] and
            // Parameters[1] are joined as the header and Parameters[2] is the first argument a {P}
            // code can reach.
            if (!int.TryParse(Parameters[0].Substring(3, Parameters[0].IndexOf(',', 3) - 3), out headerStringsCount))
            {
                throw new Exception("Invalid Agora Summary Link Query");
            }

            // From here on headerStringsCount is both the number of header chunks and the offset
            // GetValue adds to every {P} index.
            headerStringsCount--;

            StringBuilder headerSB = new StringBuilder();
            // Each chunk has its outer quotes stripped and is appended with no separator, so a
            // header value may be split across two arguments and still join up.
            for (i = 0; i < headerStringsCount; i++)
            {
                headerSB.Append(Parameters[i].Substring(1, Parameters[i].Length - 2));
            }


            // Positions 0 and 1 hold the leading 0 and the chunk count, 2 and 3 the product and
            // ledger codes, and coded entries start at index 4; a comma inside a value would split
            // it here.
            string[] headerValues = headerSB.ToString().Split(',');

            string productCode = headerValues[2];
            string ledgerCode = headerValues[3];

            string locked = "";
            // Outputs take the calling cell as target until a C= entry supplies another reference.
            string targetCell = cell.ToString();

            List<AthenaAgoraQueryFilterItem> filters = new List<AthenaAgoraQueryFilterItem>();
            List<AthenaAgoraQueryOutputItem> outputs = new List<AthenaAgoraQueryOutputItem>();

            //Data Types for when a field has a rule attached to it.
            Dictionary<string, AthenaFormulaSQSUDO> dataTypes = new Dictionary<string, AthenaFormulaSQSUDO>();

            // Entries are applied in order. T=, K=, X=, O= and M= change the last filter or
            // output, so such an entry with no earlier F= or E= indexes -1 and throws.
            for (i = 4; i < headerValues.Length; i++)
            {
                if (headerValues[i].StartsWith(FilterCodeFrom))
                {
                    // Filter values go through GetValue with quoting on, so embedded cell
                    // references and {P} arguments become string concatenations inside the quoted
                    // query.
                    filters.Add(new AthenaAgoraQueryFilterItem(GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount)));
                }
                else if (headerValues[i].StartsWith(FilterCodeTo))
                {
                    filters[filters.Count - 1].FilterToUsed = true;
                    filters[filters.Count - 1].FilterTo = GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount);
                }
                else if (headerValues[i].StartsWith(FilterCodeKey))
                {
                    filters[filters.Count - 1].FilterKey = GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount);
                }
                else if (headerValues[i].StartsWith(OutputCodeExtendedOptions))
                {
                    string option = GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount);

                    // <sFm2> is tested first. Its tags are stripped, and whatever remains, minus
                    // any {_sf_} marker, becomes the scaling factor. Options with neither tag
                    // leave ScalingType as it was.
                    if (option.IndexOf("<sFm2>") != -1)
                    {
                        outputs[outputs.Count - 1].ScalingType = 2;
                        option = option.Replace("<sFm2>", "").Replace("</sFm2>", "");
                    }
                    else if (option.IndexOf("<sFm1>") != -1)
                    {
                        outputs[outputs.Count - 1].ScalingType = 1;
                        option = option.Replace("<sFm1>", "").Replace("</sFm1>", "");
                    }

                    if (outputs[outputs.Count - 1].ScalingType > 0)
                    {
                        outputs[outputs.Count - 1].ScalingFactor = option.Replace("{_sf_}", "");
                    }
                }
                else if (headerValues[i].StartsWith(OutputCodeExtractMode))
                {
                    // An E= entry opens a new output bound to the current target cell.
                    outputs.Add(new AthenaAgoraQueryOutputItem());
                    outputs[outputs.Count - 1].TargetCell = targetCell;
                    outputs[outputs.Count - 1].ExtractMode = (csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE)int.Parse(
                        GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount)
                    );
                    // A negative mode flags sign reversal and is stored as its absolute value,
                    // e.g. E=-3 gives IsReversedSigned with mode 3.
                    if ((int)outputs[outputs.Count - 1].ExtractMode < 0)
                    {
                        outputs[outputs.Count - 1].IsReversedSigned = true;
                        outputs[outputs.Count - 1].ExtractMode = (csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE)(-1 * ((int)outputs[outputs.Count - 1].ExtractMode));
                    }
                }
                else if (headerValues[i].StartsWith(OutputCodeKey))
                {
                    string key = GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount);
                    // Keys without {Fmt}= are plain field keys; otherwise the key describes a rule
                    // field laid out as description{Fmt}=type{DefVal}=default{Formula}=formula,
                    // which is peeled off from the end.
                    if (key.IndexOf("{Fmt}=") == -1)
                    {
                        outputs[outputs.Count - 1].Key = key;
                    }
                    else
                    {
                        AthenaFormulaSQSUDO UDO = new AthenaFormulaSQSUDO();

                        // Codes are numbered from the dictionary size, so the first rule field is
                        // UDO0 and the next UDO1. Example:
                        // "Margin{Fmt}=3{Cm}1{DefVal}=0{Formula}=A-B" yields Formula "A-B",
                        // DefaultValue "0", DataType 3 and Description "Margin". The {Cm}1 part
                        // becomes ",1" and is split off unused.
                        UDO.Code = "UDO" + dataTypes.Count;
                        UDO.Formula = key.Substring(key.IndexOf("{Formula}=") + 10);
                        key = key.Substring(0, key.IndexOf("{Formula}="));

                        UDO.DefaultValue = key.Substring(key.IndexOf("{DefVal}=") + 9);
                        key = key.Substring(0, key.IndexOf("{DefVal}="));

                        string[] typeSplit = key.Substring(key.IndexOf("{Fmt}=") + 6).Replace("{Cm}", ",").Split(',');
                        UDO.DataType = (csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE)int.Parse(typeSplit[0]);
                        key = key.Substring(0, key.IndexOf("{Fmt}="));

                        UDO.Description = key;

                        UDO.ExtractEmbeddedReferences();

                        // The output key becomes "#" plus the code; the leading # is what later
                        // marks the output as a rule field needing stored settings.
                        outputs[outputs.Count - 1].Key = "#" + UDO.Code;
                        dataTypes.Add(outputs[outputs.Count - 1].Key, UDO);
                    }
                }
                else if (headerValues[i].StartsWith(OutputCodeMultiple))
                {
                    outputs[outputs.Count - 1].Multiple = int.Parse(GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount));
                }
                else if (headerValues[i].StartsWith(OutputCodeTargetCellMode))
                {
                    // C= is read without quoting because the result is used as a plain cell
                    // reference, not as text inside the query.
                    targetCell = GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, false, cell.Sheet.RowCount, cell.Sheet.ColumnCount);
                }
                else if (headerValues[i].StartsWith(FormulaCodeLocked))
                {
                    locked = GetValue(headerValues[i].Substring(2), Parameters, headerStringsCount, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount);
                }
            }

            // Every output after the first gets its own =SQSLink formula at its target cell, built
            // with the same filters and passed the cell's current value. Outputs whose target does
            // not resolve to a cell reference are skipped.
            for (i = 1; i < outputs.Count; i++)
            {
                int destRow;
                int destCol;
                bool destRowAbs;
                bool destColAbs;

                if (ExcelFunctions.TryResolveCellReference(outputs[i].TargetCell, out destRow, out destCol, out destRowAbs, out destColAbs, false))
                {
                    cell.Sheet.SetFormulaAt(destRow, destCol, "=SQSLink(" + BuildSummaryLink(productCode, ledgerCode, locked, outputs[i], filters, isDetailLink) + ")", cell.Sheet.GetCellAt(destRow, destCol).GetValue());

                    // Rule-field outputs carry their UDO to the target cell through a stored
                    // settings object looked up by the # key.
                    if (outputs[i].Key.StartsWith("#"))
                    {
                        AthenaFunctionSQSLinkSettings settings = new AthenaFunctionSQSLinkSettings(0);
                        settings.UDO = dataTypes[outputs[i].Key];
                        cell.Sheet.GetCellAt(destRow, destCol).Store(settings);
                        cell.Sheet.GetCellAt(destRow, destCol).ContainsSQSQueries = true;
                    }

                    cell.Sheet.GetCellAt(destRow, destCol).ContainsSQSQueries = true;
                    // Each written cell is made its own driller cell.
                    cell.Sheet.GetCellAt(destRow, destCol).SetDrillerCell(cell.Sheet.GetCellAt(destRow, destCol));
                }
            }


            // The first output belongs to the calling cell and is returned as its query; if no E=
            // entry was present, outputs[0] throws here.
            if (outputs[0].Key.StartsWith("#"))
            {
                AthenaFunctionSQSLinkSettings settingsFirst = new AthenaFunctionSQSLinkSettings(0);
                settingsFirst.UDO = dataTypes[outputs[0].Key];
                cell.Store(settingsFirst);
            }

            cell.ContainsSQSQueries = true;
            cell.SetDrillerCell(cell);

            return BuildSummaryLink(productCode, ledgerCode, locked, outputs[0], filters, isDetailLink);
        }

        /// <summary>
        /// Builds the quoted report query: SELECT, the TOP segment, all outputs joined by ", ", the
        /// FROM table, AND-joined filters and ORDER BY. Nothing is inserted before FROM or before
        /// AND, so spacing depends on the items' ToString text. Example: topSegment "TOP 10 " and
        /// orderBy "2 DESC" give SELECT TOP 10 &lt;outputs&gt;FROM [P.L] WHERE &lt;filters&gt;
        /// ORDER BY 2 DESC.
        /// </summary>
        private static string BuildSummaryReport(string productCode, string ledgerCode, List<AthenaAgoraQueryOutputItem> outputs, List<AthenaAgoraQueryFilterItem> filters, string topSegment, string orderBy)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("\"");
            sb.Append("SET FILTEREXTENSIONS ON ");
            sb.Append("SELECT " + topSegment);

            int i;
            for (i = 0; i < outputs.Count; i++)
            {
                sb.Append(outputs[i].ToString());
                if (i < outputs.Count - 1) { sb.Append(", "); }
            }

            sb.Append("FROM [" + productCode + "." + ledgerCode + "] ");

            if (filters.Count > 0)
            {
                sb.Append("WHERE ");
                for (i = 0; i < filters.Count; i++)
                {
                    sb.Append(filters[i].ToString());
                    if (i < filters.Count - 1) { sb.Append("AND "); }
                }
            }

            sb.Append(" ORDER BY " + orderBy);
            sb.Append("\"");

            return sb.ToString();
        }

        /// <summary>
        /// Builds the quoted query for a single output; the SUMMARY_LINK mode line is prepended
        /// only when isDetailLink is false, and unlike the report query there is no TOP or ORDER BY
        /// part.
        /// </summary>
        private static string BuildSummaryLink(string productCode, string ledgerCode, string locked, AthenaAgoraQueryOutputItem output, List<AthenaAgoraQueryFilterItem> filters, bool isDetailLink)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("\"");

            if (!isDetailLink)
            {
                sb.Append("SET QUERYMODE SUMMARY_LINK ");
            }

            sb.Append("SET FILTEREXTENSIONS ON ");
            sb.Append("SELECT ");

            sb.Append(output.ToString());
            sb.Append("FROM [" + productCode + "." + ledgerCode + "] ");

            if (filters.Count > 0)
            {
                sb.Append("WHERE ");

                for (int i = 0; i < filters.Count; i++)
                {
                    sb.Append(filters[i].ToString());
                    if (i < filters.Count - 1) { sb.Append("AND "); }
                }
            }

            sb.Append("\"");

            return sb.ToString();
        }

        /// <summary>
        /// Checks for the form "text =Ref": the value needs at least one space and its last
        /// space-separated word must start with "=". Any sheet prefix up to "!" is dropped before
        /// the reference is checked against the sheet bounds, e.g. "Region =Sheet2!C4" tests "C4".
        /// </summary>
        private static bool IsValidEmbededCellReference(string value, int maxRow, int maxColumn)
        {
            string[] split = value.Split(' ');

            if (split.Length <= 1) { return false; }
            if (!split[split.Length - 1].StartsWith("=")) { return false; }

            string cellRef = split[split.Length - 1].Substring(1);
            int sheetSep = cellRef.IndexOf('!');
            if (sheetSep == -1) { return ExcelFunctions.IsValidCellReference(cellRef, maxRow, maxColumn); }

            return ExcelFunctions.IsValidCellReference(cellRef.Substring(sheetSep + 1), maxRow, maxColumn);
        }

        /// <summary>
        /// Resolves one coded value into query text. With useQuotes the inserted part is wrapped in
        /// " &amp; and &amp; " so that, inside the quoted query string, it becomes a formula
        /// concatenation rather than literal text.
        /// </summary>
        private static string GetValue(string value, List<string> Parameters, int parameterOffset, bool useQuotes, int maxRow, int maxColumn)
        {
            int pIndex;
            pIndex = value.IndexOf("{P}");

            if (pIndex == -1)
            {
                pIndex = value.IndexOf('=');

                // Without {P}, a trailing "=Ref" word is spliced in after the first '=' of the
                // value. Example: "Q1 =B2" with quoting becomes Q1 =" & B2 & ".
                if (pIndex != -1 && IsValidEmbededCellReference(value, maxRow, maxColumn))
                {
                    StringBuilder sb = new StringBuilder();

                    sb.Append(value.Remove(pIndex + 1));
                    if (useQuotes) { sb.Append("\" & "); }
                    sb.Append(value.Substring(pIndex + 1));
                    if (useQuotes) { sb.Append(" & \""); }

                    return sb.ToString();
                }

                return value;
            }
            else
            {
                StringBuilder sb = new StringBuilder();
                // The number after {P} is an argument index relative to parameterOffset. Example:
                // "North {P}0" with offset 2 and quoting gives North " & Parameters[2] & ". Text
                // before {P} that is itself a valid cell reference is dropped, so only the
                // argument is inserted.
                int pOffset = int.Parse(value.Substring(pIndex + 3));
                string pValue = value.Remove(pIndex);

                if (!ExcelFunctions.IsValidCellReference(pValue, maxRow, maxColumn)) { sb.Append(pValue); }

                if (useQuotes) { sb.Append("\" & "); }
                sb.Append(Parameters[parameterOffset + pOffset]);
                if (useQuotes) { sb.Append(" & \""); }

                return sb.ToString();
            }
        }

        /// <summary>
        /// Returns the value unchanged when it has no "{P"; otherwise keeps only the text before
        /// it, wrapped in the concatenation markers when useQuotes is set.
        /// </summary>
        private static string GetValue(string value, bool useQuotes)
        {
            int pIndex;
            pIndex = value.IndexOf("{P");

            if (pIndex == -1)
            {
                return value;
            }

            return (useQuotes ? "\" & " : "") + value.Substring(0, pIndex) + (useQuotes ? " & \"" : "");
        }

        /// <summary>
        /// Decodes a summary-report formula whose first argument is "0,id". The definition comes
        /// from the hidden builder sheet row tagged "&gt;&gt;id" and the report size from the
        /// cell's XLBImportBuffer. The returned text is the quoted report query followed by the
        /// header, caption and totals flags.
        /// </summary>
        public static string DecodeSQSReportsFromAgora(string parameters, AthenaCell cell)
        {
            // An empty import buffer is rejected up front, since the report's row and column
            // counts come only from it.
            if (cell.XLBImportBuffer.Length == 0) { throw new Exception("Missing Data Validation Information About Summary Report"); }

            List<string> Parameters = FunctionBase.ResolveFunctionParameters(parameters);
            if (Parameters.Count == 0) { throw new Exception("Invalid Agora Summary Report Query"); }

            // Quotes are stripped by position; valueSplit[1] is the id matched against the hidden
            // sheet.
            string value = Parameters[0].Substring(1, Parameters[0].Length - 2);
            string[] valueSplit = value.Split(',');

            if (valueSplit.Length <= 1) { throw new Exception("Invalid Agora Summary Report Query"); }
            if (valueSplit[0] != "0") { throw new Exception("Invalid Agora Summary Report Query"); }

            AthenaWorksheet excelHiddenXLBBuilderSheet = cell.Sheet.WorksheetProvider.GetSheet(AgoraHiddenXLBSheetName);
            StringBuilder queryArgs = new StringBuilder();

            int i;
            int workbookRowIndex = -1;

            // Only column 0 is searched, and the first row whose formula equals ">>" plus the id
            // wins.
            for (i = 0; i < excelHiddenXLBBuilderSheet.RowCount; i++)
            {
                if (excelHiddenXLBBuilderSheet.GetCellAt(i, 0).Formula == ">>" + valueSplit[1])
                {
                    workbookRowIndex = i;
                    break;
                }
            }

            if (workbookRowIndex == -1) { throw new Exception("Invalid Agora Summary Report Query"); }

            // The definition is stored in columns 2 onward of that row; each cell loses its first
            // two characters and the rest is appended, stopping at the first empty cell.
            for (i = 2; i < excelHiddenXLBBuilderSheet.ColumnCount; i++)
            {
                if (excelHiddenXLBBuilderSheet.GetCellAt(workbookRowIndex, i).Formula.Length == 0) { break; }
                queryArgs.Append(excelHiddenXLBBuilderSheet.GetCellAt(workbookRowIndex, i).Formula.Substring(2));
            }

            AthenaFunctionSQSReportSettings settings = new AthenaFunctionSQSReportSettings();
            string productCode = "";
            string ledgerCode = "";

            bool showHeaders = false;
            bool showCaptions = true;
            bool showTotals = false;

            bool topPercentDef = false;
            int topPercentVal = 0;
            bool topPercentIsPercent = false;

            List<AthenaAgoraQueryFilterItem> filters = new List<AthenaAgoraQueryFilterItem>();
            List<AthenaAgoraQueryOutputItem> outputs = new List<AthenaAgoraQueryOutputItem>();

            //Data Types for when a field has a rule attached to it.
            AthenaFormulaSQSUDO UDO;

            csSetup setupFile = new csSetup();
            string queryBuffer = queryArgs.ToString();
            setupFile.LoadFromMyOwnBuffer(queryBuffer);

            setupFile.Find("");

            // Codes are matched exactly except the filterFrom_, filterTo_ and outputField_
            // prefixes, whose suffix carries the filter key or the output definition.
            while (!setupFile.Eof())
            {
                if (setupFile.Code == "systemProduct") { productCode = (string)setupFile.Data; }
                else if (setupFile.Code == "systemTable") { ledgerCode = (string)setupFile.Data; }
                else if (setupFile.Code.StartsWith("filterFrom_"))
                {
                    // The filter key is the code text after "filterFrom_" (11 characters).
                    // GetValue runs with offset 0 here, so {P}n indexes Parameters[n] directly.
                    filters.Add(new AthenaAgoraQueryFilterItem(GetValue((string)setupFile.Data, Parameters, 0, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount))); 
                    filters[filters.Count - 1].FilterKey = setupFile.Code.Substring(11);
                }
                else if (setupFile.Code.StartsWith("filterTo_"))
                {
                    // filterTo_ completes the filter added last and needs a preceding filterFrom_
                    // entry.
                    filters[filters.Count - 1].FilterToUsed = true; 
                    filters[filters.Count - 1].FilterTo = GetValue((string)setupFile.Data, Parameters, 0, true, cell.Sheet.RowCount, cell.Sheet.ColumnCount);
                }
                else if (setupFile.Code.StartsWith("outputField_"))
                {
                    // The output definition lives in the code after "outputField_" (12
                    // characters); the entry's data holds only the sort rank.
                    string outputValue = setupFile.Code.Substring(12);
                    outputs.Add(new AthenaAgoraQueryOutputItem());

                    //Normal field, not a datatype
                    if (outputValue.IndexOf("{Fmt}") == -1)
                    {
                        string option = "";
                        string extractType = "";

                        // Extended options sit between {ExtendedOpt>} and {ExtendedOpt<}, each 14
                        // characters long, and are cut off the definition before the extract type
                        // is read.
                        if (outputValue.IndexOf("{ExtendedOpt>") != -1)
                        {
                            option = outputValue.Substring(outputValue.IndexOf("{ExtendedOpt>}") + 14, outputValue.IndexOf("{ExtendedOpt<}") - outputValue.IndexOf("{ExtendedOpt>}") - 14);
                            outputValue = outputValue.Substring(0, outputValue.IndexOf("{ExtendedOpt>}"));

                            if (option.IndexOf("<sFm2>") != -1)
                            {
                                outputs[outputs.Count - 1].ScalingType = 2;
                                option = option.Replace("<sFm2>", "").Replace("</sFm2>", "");
                            }
                            else if (option.IndexOf("<sFm1>") != -1)
                            {
                                outputs[outputs.Count - 1].ScalingType = 1;
                                option = option.Replace("<sFm1>", "").Replace("</sFm1>", "");
                            }

                            if (outputs[outputs.Count - 1].ScalingType > 0)
                            {
                                outputs[outputs.Count - 1].ScalingFactor = option.Replace("{_sf_}", "");
                            }
                        }

                        // Without {ExtractType} the mode is 0; otherwise the number after the
                        // 13-character marker is parsed and the marker removed from the key.
                        if (outputValue.IndexOf("{ExtractType}") == -1)
                        {
                            outputs[outputs.Count - 1].Key = outputValue;
                            outputs[outputs.Count - 1].ExtractMode = 0;

                        }
                        else
                        {
                            extractType = outputValue.Substring(outputValue.IndexOf("{ExtractType}") + 13);
                            outputValue = outputValue.Substring(0, outputValue.IndexOf("{ExtractType}"));

                            outputs[outputs.Count - 1].Key = outputValue;
                            outputs[outputs.Count - 1].ExtractMode = (csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE)int.Parse(extractType);
                        }

                        // Modes 10000 to 19999 encode a segment: digits two and three give the
                        // offset and digits four and five the length. Example: 10305 gives
                        // SegmentOffset 3 and SegmentLength 5, and ExtractMode stays 10305.
                        if ((int)outputs[outputs.Count - 1].ExtractMode >= 10000 && (int)outputs[outputs.Count - 1].ExtractMode <= 19999)
                        {
                            string temp = ((int)outputs[outputs.Count - 1].ExtractMode).ToString();
                            outputs[outputs.Count - 1].IsSegmented = true;
                            outputs[outputs.Count - 1].SegmentOffset = int.Parse(temp.Substring(1, 2));
                            outputs[outputs.Count - 1].SegmentLength = int.Parse(temp.Substring(3, 2));
                        }

                        if ((int)outputs[outputs.Count - 1].ExtractMode < 0)
                        {
                            outputs[outputs.Count - 1].IsReversedSigned = true;
                            outputs[outputs.Count - 1].ExtractMode = (csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE)(-1 * ((int)outputs[outputs.Count - 1].ExtractMode));
                        }

                        // Sort rank: "3" sorts ascending as third key, "(2)" is stored as -2 for
                        // descending as second key, and an empty value leaves the rank as it was.
                        if (!setupFile.Data.ToString().Equals(""))
                        {
                            if (setupFile.Data.ToString().StartsWith("("))
                                outputs[outputs.Count - 1].SortOrder = -1 * int.Parse(setupFile.Data.ToString().Replace("(", "").Replace(")", ""));
                            else
                                outputs[outputs.Count - 1].SortOrder = int.Parse(setupFile.Data.ToString());
                        }

                    }
                    //Datatype field
                    else
                    {
                        UDO = new AthenaFormulaSQSUDO();

                        // Report UDO codes start at UDO1 and follow the settings dictionary size;
                        // the dictionary key has no #, while the output key gets one. Unlike the
                        // link decoder, {Cm} is not replaced before the type is split.
                        UDO.Code = "UDO" + (settings.UDOs.Count + 1);
                        UDO.Formula = outputValue.Substring(outputValue.IndexOf("{Formula}=") + 10);
                        outputValue = outputValue.Substring(0, outputValue.IndexOf("{Formula}="));

                        UDO.DefaultValue = outputValue.Substring(outputValue.IndexOf("{DefVal}=") + 9);
                        outputValue = outputValue.Substring(0, outputValue.IndexOf("{DefVal}="));

                        string[] typeSplit = outputValue.Substring(outputValue.IndexOf("{Fmt}=") + 6).Split(',');
                        UDO.DataType = (csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE)int.Parse(typeSplit[0]);
                        outputValue = outputValue.Substring(0, outputValue.IndexOf("{Fmt}="));

                        UDO.Description = outputValue;
                        UDO.ExtractEmbeddedReferences();
                        
                        outputs[outputs.Count - 1].Key = "#" + UDO.Code;
                        settings.UDOs.Add(UDO.Code, UDO);
                    }
                }
                else if (setupFile.Code == "settngOutputHeaders")
                {
                    // These values are unboxed as Int16, so Data must hold a boxed short; only 1
                    // turns a flag on.
                    showHeaders = (Int16)setupFile.Data == 1;
                }
                else if (setupFile.Code == "settngOutputCaptions")
                {
                    showCaptions = (Int16)setupFile.Data == 1;
                }
                else if (setupFile.Code == "settngOutputTotals")
                {
                    showTotals = (Int16)setupFile.Data == 1;
                }
                else if (setupFile.Code == "settngTopPercent")
                {
                    // An empty value leaves TOP off; "10%" gives TOP 10 PERCENT and "25" gives TOP
                    // 25.
                    if (setupFile.Data.Equals(""))
                    {
                        topPercentDef = false;
                    }
                    else
                    {
                        topPercentDef = true;

                        if (setupFile.Data.ToString().EndsWith("%"))
                        {
                            topPercentIsPercent = true;
                            topPercentVal = int.Parse(setupFile.Data.ToString().Replace("%", ""));
                        }
                        else
                        {
                            topPercentIsPercent = false;
                            topPercentVal = int.Parse(setupFile.Data.ToString());
                        }

                    }
                }
                else if (setupFile.Code == "formatType")
                {
                    // formatType is a numeric style id; each format entry below ORs one option
                    // flag into StyleOptions when its value is "1" and leaves it unchanged
                    // otherwise.
                    settings.ReportStyle = (AthenaSQSReportStyles)int.Parse(setupFile.Data.ToString());
                }
                else if (setupFile.Code == "formatNumber")
                {
                    if (setupFile.Data.ToString() == "1")
                        settings.StyleOptions = settings.StyleOptions | AthenaSQSReportStyleOptions.ApplyNumberFormat;
                }
                else if (setupFile.Code == "formatPattern")
                {
                    if (setupFile.Data.ToString() == "1")
                        settings.StyleOptions = settings.StyleOptions | AthenaSQSReportStyleOptions.ApplyPatternFormat;
                }
                else if (setupFile.Code == "formatFont")
                {
                    if (setupFile.Data.ToString() == "1")
                        settings.StyleOptions = settings.StyleOptions | AthenaSQSReportStyleOptions.ApplyFontFormat;
                }
                else if (setupFile.Code == "formatWidth")
                {
                    if (setupFile.Data.ToString() == "1")
                        settings.StyleOptions = settings.StyleOptions | AthenaSQSReportStyleOptions.ApplyWidthFormat;
                }
                else if (setupFile.Code == "formatAlignment")
                {
                    if (setupFile.Data.ToString() == "1")
                        settings.StyleOptions = settings.StyleOptions | AthenaSQSReportStyleOptions.ApplyAlignmentFormat;
                }
                else if (setupFile.Code == "formatBorder")
                {
                    if (setupFile.Data.ToString() == "1")
                        settings.StyleOptions = settings.StyleOptions | AthenaSQSReportStyleOptions.ApplyBorderFormat;
                }

                setupFile.MoveNext();
            }

            //Get Extra Settings
            csScript scrip = new csScript();

            bool ismem = true;

            queryBuffer = cell.XLBImportBuffer;
            // The import buffer is read as code/value pairs; only XLBRowCount and XLBColCount are
            // used, and both values are unboxed as int.
            scrip.Start(ref queryBuffer, ref ismem);

            while (!scrip.EOF())
            {
                if (scrip.Code == "XLBRowCount")
                {
                    // The stored row count is one more than XLBRowCount, e.g. 4 gives 5 rows.
                    settings.RowCount = ((int)scrip.Value + 1);
                }
                else if (scrip.Code == "XLBColCount")
                {
                    settings.ColumnCount = (int)scrip.Value;
                }

                scrip.MoveNext();
            }

            //Pin driver down to all excel cells
            cell.Store(settings);
            // Every cell of the RowCount by ColumnCount block starting at the calling cell points
            // back to it as driller. With counts 5 and 3 that is 15 cells, running right and down
            // from the calling cell.
            cell.RequiresCleanEvent = true;
            
            for (int x1 = 0; x1 < settings.RowCount; x1++)
            {
                for (int x2 = 0; x2 < settings.ColumnCount; x2++)
                {
                    cell.Sheet.GetCellAt(cell.Row + x1, cell.Column + x2).SetDrillerCell(cell);
                }
            }

            string topSegment = "";

            // Yields "TOP 10 PERCENT " or "TOP 25 " with a trailing space, since
            // BuildSummaryReport places it directly before the first output.
            if (topPercentDef)
            {
                topSegment = "TOP";
                topSegment += " " + topPercentVal;

                if (topPercentIsPercent)
                    topSegment += " PERCENT";

                topSegment += " ";
            }

            // Builds ORDER BY from ranks taken in sequence from 1; each match appends the output's
            // 1-based position and a negative rank adds DESC. Example: ranks [0, -2, 1] give "3,2
            // DESC". Rank 0 never matches, and a gap in the sequence stops later ranks from being
            // used.
            string orderBy = "";
            int orderCounter = 1;

            for (int x1 = 0; x1 < outputs.Count; x1++)
            {
                for (int x2 = 0; x2 < outputs.Count; x2++)
                {
                    if (Math.Abs(outputs[x2].SortOrder) == orderCounter)
                    {
                        if (orderBy.Length > 0)
                        {
                            orderBy += ",";
                        }

                        orderBy += (x2 + 1);

                        if (outputs[x2].SortOrder < 0)
                            orderBy += " DESC";

                        orderCounter++;
                    }
                }
            }

            // With no ranks the first column is used.
            if (orderBy.Length == 0)
            {
                orderBy = "1";
            }

            cell.ContainsSQSQueries = true;
            // The flags are appended with bool.ToString, e.g. ",False,True,False" for the
            // defaults.
            return BuildSummaryReport(productCode, ledgerCode, outputs, filters, topSegment, orderBy) + "," + showHeaders + "," + showCaptions + "," + showTotals;
        }

        #endregion
    }
}
