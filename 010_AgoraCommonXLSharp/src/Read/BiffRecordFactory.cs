/*
 * Maps a numeric record code to a fixed English label by casting it to BiffRecordCodes and
 * switching on the result. Listed members return their label directly, and several members share
 * one label. Any value without a case falls to a fallback string that still carries the number and
 * the enum's own text for it. The class keeps no state, so its single static method can be called
 * at any time.
 */
namespace Agora.Common.XLSharp.Read
{
    internal class BiffRecordFactory
    {
        /// <summary>
        /// Casting an int to an enum never throws in C#, so every integer reaches the switch and is
        /// matched by its underlying value; codes that match no case end in the default branch.
        /// </summary>
        public static string ToString(int Code)
        {
            BiffRecordCodes recordCode = (BiffRecordCodes)Code;
            // Case labels must hold distinct constant values, so two members that share a value
            // cannot both be listed; adding a case for a value already handled is a compile error
            // rather than a silent override.
            switch (recordCode)
            {
                // Each case returns at once, so the order of the cases does not change any result
                // and they can be rearranged freely.
                case BiffRecordCodes.BOF: return "Beginning Of File";
                case BiffRecordCodes.BoundSheet: return "Bound Sheet";
                case BiffRecordCodes.EOF: return "End Of File";
                case BiffRecordCodes.Protect: return "Protected Record";
                case BiffRecordCodes.CodePage: return "Code Page Record";
                case BiffRecordCodes.NineteenFour: return "Nineteen Four Record";
                case BiffRecordCodes.Country: return "Country Record";
                case BiffRecordCodes.ObjProj: return "Workbook Contains Macros Record";
                case BiffRecordCodes.ExternalName: return "External Name Record";
                case BiffRecordCodes.FilePass: return "Workbook Is Password Protected";
                case BiffRecordCodes.Palette: return "Workbook Colour Palette";
                case BiffRecordCodes.Font: return "Font Record";
                case BiffRecordCodes.Name: return "Named Range Record";
                case BiffRecordCodes.ExternalSheet: return "External Sheet Record";
                case BiffRecordCodes.XF: return "XF Style Record";
                case BiffRecordCodes.MSODrawingGroup: return "MSO Drawing Group Record";
                case BiffRecordCodes.SST: return "Shared String Table Record";
                case BiffRecordCodes.Dimension: return "Sheet Dimension Record";
                case BiffRecordCodes.PrintGridLines: return "Print Gridlines Record";
                case BiffRecordCodes.PrintHeaders: return "Print Headers Record";
                case BiffRecordCodes.Pane: return "Worksheet Pane Record";
                case BiffRecordCodes.SCL: return "Worksheet Zoom Factor Record";
                case BiffRecordCodes.WSBool: return "Workspace Information Record";
                case BiffRecordCodes.DefaultColumnWidth: return "Default Column Width Record";
                case BiffRecordCodes.DefaultRowHeight: return "Default Row Height Record";
                // Stacked labels fall through to the next return: the four margin codes all yield
                // the same text, so the label alone cannot tell left from top, and callers needing
                // that must keep the numeric code.
                case BiffRecordCodes.LeftMargin:
                case BiffRecordCodes.RightMargin:
                case BiffRecordCodes.TopMargin:
                case BiffRecordCodes.BottomMargin: return "Margin Record";
                case BiffRecordCodes.Setup: return "Print Settings Record";
                case BiffRecordCodes.VerticalPageBreaks: return "Vertical Page Break Record";
                case BiffRecordCodes.HorizontalPageBreaks: return "Horizontal Page Break Record";
                case BiffRecordCodes.HCenter: return "Horizontal Centre Record";
                case BiffRecordCodes.VCenter: return "Vertical Centre Record";
                case BiffRecordCodes.Header: return "Worksheet Header Record";
                case BiffRecordCodes.Footer: return "Worksheet Footer Record";
                case BiffRecordCodes.ColumnInfo: return "Column Information Record";
                case BiffRecordCodes.Row: return "Row Information Record";
                case BiffRecordCodes.MergedCells: return "Merge Cells Record";
                case BiffRecordCodes.LabelSST: return "Label SST Record";
                case BiffRecordCodes.Blank: return "Blank Cell Record";
                case BiffRecordCodes.MulBlank: return "Multiple Blank Cells Record";
                case BiffRecordCodes.BoolCell: return "Boolean Cell Record";
                case BiffRecordCodes.Number: return "Number Cell Record";
                // RK and RK2 are two distinct codes with one label, so output that shows only the
                // label hides which of the two was met.
                case BiffRecordCodes.RK: 
                case BiffRecordCodes.RK2: return "RK Cell Record";
                // Formula2 and Formula likewise share a label; the order of the stacked labels
                // does not matter.
                case BiffRecordCodes.Formula2:
                case BiffRecordCodes.Formula: return "Formula Cell Record";
                // String is labelled as a formula's string result, not as a general string, which
                // is the text to search for when tracing this member.
                case BiffRecordCodes.String: return "Formula String Result Record";
                // Not every label ends in Record: this one and those for FilePass, Palette,
                // ButtonPropertySet and Chart_SerFmt do not, so code that parses these labels
                // cannot rely on that suffix.
                case BiffRecordCodes.MulRK: return "Multiple RK Cell Values";
                case BiffRecordCodes.Guts: return "Sheet Gutter Info Record";
                case BiffRecordCodes.HideObj: return "Object Hide Mode Record";
                case BiffRecordCodes.Precision: return "Precision Record";
                case BiffRecordCodes.RefreshAll: return "Refresh All Record";
                case BiffRecordCodes.BookBool: return "Book Bool Record";
                case BiffRecordCodes.Backup: return "Backup Record";
                case BiffRecordCodes.WriteAccess: return "Write Access Record";
                case BiffRecordCodes.DSF: return "DSF Record";
                case BiffRecordCodes.CalcMode: return "Calc Mode Record";
                case BiffRecordCodes.CalcCount: return "Calc Count Record";
                case BiffRecordCodes.RefMode: return "Ref Mode Record";
                case BiffRecordCodes.Iteration: return "Iteration Record";
                case BiffRecordCodes.Delta: return "Delta Record";
                case BiffRecordCodes.SaveRecalc: return "Save Recalc Record";
                // Here and for WSBool and SCL the label shares little with the member name, so
                // search by member rather than by label when tracing a record.
                case BiffRecordCodes.Window2: return "Worksheet Settings Record";
                case BiffRecordCodes.MSODrawing: return "MSO Drawing Record";
                case BiffRecordCodes.Obj: return "Object Record";
                case BiffRecordCodes.TXO: return "TXO Record";
                case BiffRecordCodes.Note: return "Note Record";
                case BiffRecordCodes.TabID: return "Tab ID Record";
                case BiffRecordCodes.ButtonPropertySet: return "Button Property Set";
                case BiffRecordCodes.SupBook: return "Sup Book Record";
                case BiffRecordCodes.XCT: return "XCT Record";
                case BiffRecordCodes.SharedFormula: return "Shared Formula Record";
                case BiffRecordCodes.Format: return "Format Record";
                case BiffRecordCodes.DV: return "Data Validation Record";
                case BiffRecordCodes.HLink: return "Hyperlink Record";
                // From here on every case is a Chart_ member whose label starts with Chart, and no
                // earlier named case uses that word, so among the listed codes a label beginning
                // with Chart marks a chart record.
                case BiffRecordCodes.Chart_3D: return "Chart 3D Record";
                case BiffRecordCodes.Chart_AI: return "Chart AI Record";
                case BiffRecordCodes.Chart_Area: return "Chart Area Record";
                case BiffRecordCodes.Chart_AreaFormat: return "Chart Area Format Record";
                case BiffRecordCodes.Chart_AttachedLabel: return "Chart Attached Label Record";
                case BiffRecordCodes.Chart_Axcext: return "Chart Axis Options Record";
                case BiffRecordCodes.Chart_AxesUsed: return "Chart Axes Used Record";
                case BiffRecordCodes.Chart_Axis: return "Chart Axis Record";
                case BiffRecordCodes.Chart_AxisLineFormat: return "Chart Axis Line Format Record";
                case BiffRecordCodes.Chart_AxisParent: return "Chart Axis Parent Record";
                case BiffRecordCodes.Chart_Bar: return "Chart Bar Record";
                case BiffRecordCodes.Chart_Begin: return "Chart Begin Record";
                case BiffRecordCodes.Chart_End: return "Chart End Record";
                case BiffRecordCodes.Chart_BoPPoP: return "Chart Bar of Pie / Pie of Pie Record";
                case BiffRecordCodes.Chart_BoPPoPCustom: return "Chart Bar of Pie / Pie of Pie Custom Record";
                case BiffRecordCodes.Chart_CatSerRange: return "Chart Category Series Range Record";
                case BiffRecordCodes.Chart_Chart: return "Chart Location And Dimensions Record";
                // The Chart label prefix is added to a name that already starts with Chart, giving
                // the doubled word in this label and the next.
                case BiffRecordCodes.Chart_ChartFormat: return "Chart Chart Format Record";
                case BiffRecordCodes.Chart_ChartLine: return "Chart Chart Line Record";
                case BiffRecordCodes.Chart_Dat: return "Chart Data Table Options Record";
                case BiffRecordCodes.Chart_DataFormat: return "Chart Data Format Record";
                case BiffRecordCodes.Chart_DefaultText: return "Chart Default Text Record";
                case BiffRecordCodes.Chart_DropBar: return "Chart Drop Bar Record";
                case BiffRecordCodes.Chart_FBI: return "Chart Font Basis Record";
                case BiffRecordCodes.Chart_FontX: return "Chart Font Index Record";
                case BiffRecordCodes.Chart_Frame: return "Chart Frame Record";
                case BiffRecordCodes.Chart_IFMT: return "Chart Number Format Record";
                case BiffRecordCodes.Chart_Legend: return "Chart Legend Record";
                case BiffRecordCodes.Chart_LegendXN: return "Chart Legend Exception Record";
                case BiffRecordCodes.Chart_Line: return "Chart Line Record";
                case BiffRecordCodes.Chart_LineFormat: return "Chart Line Format Record";
                case BiffRecordCodes.Chart_MarkerFormat: return "Chart Marker Format Record";
                case BiffRecordCodes.Chart_ObjectLink: return "Chart Object Link Record";
                case BiffRecordCodes.Chart_PicF: return "Chart Picture Format Record";
                case BiffRecordCodes.Chart_Pie: return "Chart Pie Record";
                case BiffRecordCodes.Chart_PieFormat: return "Chart Pie Format Record";
                case BiffRecordCodes.Chart_PlotArea: return "Chart Plot Area Record";
                case BiffRecordCodes.Chart_PlotGrowth: return "Chart Plot Growth Record";
                case BiffRecordCodes.Chart_POS: return "Chart Position Information Record";
                case BiffRecordCodes.Chart_Radar: return "Chart Radar Record";
                case BiffRecordCodes.Chart_RadarArea: return "Chart Radar Area Record";
                case BiffRecordCodes.Chart_SBaseRef: return "Chart Pivot Table Reference Record";
                case BiffRecordCodes.Chart_Scatter: return "Chart Scatter Record";
                case BiffRecordCodes.Chart_SerAuxErrBar: return "Chart Series Error Bar Record";
                case BiffRecordCodes.Chart_SerAuxTrend: return "Chart Series Trend Record";
                case BiffRecordCodes.Chart_SerFmt: return "Chart Series Format";
                case BiffRecordCodes.Chart_Series: return "Chart Series Record";
                case BiffRecordCodes.Chart_SeriesList: return "Chart Series List Record";
                case BiffRecordCodes.Chart_SeriesText: return "Chart Series Text Record";
                case BiffRecordCodes.Chart_SerParent: return "Chart Series Parent Record";
                case BiffRecordCodes.Chart_SerToCrt: return "Chart Series Chart - Group Index Record";
                case BiffRecordCodes.Chart_ShtProps: return "Chart Sheet Properties Record";
                case BiffRecordCodes.Chart_SIIndex: return "Chart Series Index Record";
                case BiffRecordCodes.Chart_Surface: return "Chart Surface Record";
                case BiffRecordCodes.Chart_Text: return "Chart Text Record";
                case BiffRecordCodes.Chart_Tick: return "Chart Tick Record";
                case BiffRecordCodes.Chart_ValueRange: return "Chart Value Range Record";
                // Values with no case give "??? - ", the decimal code, then the enum's own text in
                // parentheses. A member that exists but has no case shows its name there, which
                // reveals named members this switch leaves out; a value matching no member of a
                // non-flags enum prints as digits, so 12345 would give "??? - 12345 (12345)".
                default: return "??? - " + Code + " (" + ((BiffRecordCodes)Code) + ")";
            }
        }
    }
}
