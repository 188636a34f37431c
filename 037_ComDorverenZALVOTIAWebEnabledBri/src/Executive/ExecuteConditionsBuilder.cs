/*
 * Turns a RecalculationOption and an ICE file path into one multi-line condition text, one
 * parameter per line, with each line's template taken from the ICEExecute settings.
 * BuildExecuteCondition first derives shared state: the file's base name and folder, a
 * content-table flag, and four selection lists gathered from either the primary sheets or the
 * chosen drill path tree. It then appends each section to _builder in a fixed order. The PDF, HTML
 * and Office sections read that shared state, so the derivation steps must run first. An instance
 * accumulates into its builders and is meant for a single BuildExecuteCondition call.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    /// <summary>
    /// ICEFileExecutor.Execute creates one per execution with a random uid. No field is reset, so a
    /// second BuildExecuteCondition call would append every section and selection entry again.
    /// </summary>
    internal class ExecuteConditionsBuilder
    {
        #region * Static Fields

        /// <summary>
        /// Settings object whose string properties are the line templates. Templates with
        /// placeholders are filled by string.Format, and the rest are appended unchanged.
        /// </summary>
        private static readonly Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Properties.ICEExecute ICE_EXECUTE_PARAMS =
            Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Properties.ICEExecute.Default;

        /// <summary>
        /// Output path templates are the folder, a backslash, the base name and an extension. For
        /// example, folder C:\data and name Report give C:\data\Report.pdf, and the Office template
        /// ends in .* instead of a fixed extension.
        /// </summary>
        private static readonly string PDF_EXTENSION = "{0}\\{1}.pdf";

        private static readonly string OFFICE_EXTENSION = "{0}\\{1}.*";

        private static readonly string HTML_EXTENSION = "{0}\\{1}.htm";

        /// <summary>
        /// Doubled braces are literal, so a selected sheet S1 yields {S1} and an unselected one
        /// formatted with the asterisk yields {*S1}.
        /// </summary>
        private static readonly string SELECTED_SHEETS_FORMAT = "{{{0}{1}}}";

        /// <summary>
        /// Output entries pair a sheet with an output kind, e.g. {S1:n} where n is the OutputType's
        /// integer value, or {*S1:n} with the asterisk prefix.
        /// </summary>
        private static readonly string SELECTED_OUTPUTS_FORMAT = "{{{0}{1}:{2}}}";

        private static readonly string ASTERISK = "*";

        private static ISSLog s_log = new SSLog(typeof(ExecuteConditionsBuilder));

        #endregion

        #region * Private Fields

        /// <summary>
        /// Base name without its last extension and the containing directory, both filled by
        /// GetFileInfo and used for output paths and the HTML title.
        /// </summary>
        private string _fileName;
        private string _iceFilePath;
        private string _folder;
        private RecalculationOption _option;
        private StringBuilder _builder;
        /// <summary>
        /// Holds entries for selected sheets and outputs only, and is shared by the PDF and HTML
        /// sections.
        /// </summary>
        private StringBuilder _selectedSheetsBuilder = new StringBuilder();
        private StringBuilder _selectedOutputsBuilder = new StringBuilder();

        /// <summary>
        /// Holds an entry for every sheet and output visited, with unselected ones prefixed by an
        /// asterisk, and is read only by the Office section.
        /// </summary>
        private StringBuilder _selectedOfficeSheetsBuilder = new StringBuilder();
        private StringBuilder _selectedOfficeOutputsBuilder = new StringBuilder();

        /// <summary>
        /// Enable when a content table was requested. It drives the HTML drill tree and icon lines
        /// and the Office icon and tree lines.
        /// </summary>
        private ExecuteFlag _contentTableFlag;

        /// <summary>
        /// Random value from ICEFileExecutor, written as the last line and also passed to the
        /// execute call.
        /// </summary>
        private double _uid;

        /// <summary>
        /// Set as soon as any profile passes the selection test. If it stays false,
        /// BuildSelectedContent throws.
        /// </summary>
        private bool _isAnySheetChosen;

        #endregion

        #region * Constructors

        /// <summary>
        /// Validates only the path and option and stores the uid as given; no file access happens
        /// here.
        /// </summary>
        internal ExecuteConditionsBuilder(string iceFilePath, RecalculationOption option, double uid)
        {
            ArgumentHelper.CheckNotNullOrEmpty("iceFilePath", iceFilePath);
            ArgumentHelper.CheckNotNull("option", option);

            _iceFilePath = iceFilePath;
            _option = option;
            _builder = new StringBuilder();
            _uid = uid;
        }

        #endregion

        #region * Internal Methods

        /// <summary>
        /// Builds the entire ICE execute condition string. Called by ICEFileExecutor.Execute only.
        /// 
        /// The condition string is constructed in the following order:
        /// 1) File Condition
        /// 2) File Extraction Condition
        /// 3) Drill Condition
        /// 4) Archive and Logon Condition
        /// 5) Report Desk Condition
        /// 6) Prompting Condition
        /// 7) Save Condition
        /// 8) Printing Condition
        /// 9) PDF Condition
        /// 10) HTML Condition
        /// 11) Office Condition
        /// 12) Email Condition
        /// 13) Process ID
        /// </summary>
        /// <returns>The condition string for ICE execute.</returns>
        internal string BuildExecuteCondition()
        {
            // These first three calls only fill fields, and they must precede the PDF, HTML and
            // Office builders that read them. BuildSelectedContent also throws before anything is
            // appended if no sheet is chosen.
            GetFileInfo();
            GetOutputContentTable();
            BuildSelectedContent();
            BuildFileCondition();
            BuildExtractCondition();
            BuildExecuteDrillCondition();
            BuildArchiveCondition();
            BuildLogonCondition();
            BuildReportDeskCondition();
            BuildPromptCondition();


            BuildSaveCondition();
            BuildPrintCondition();
            BuildPDFCondition();
            BuildHtmlCondition();
            BuildOfficeCondition();
            BuildEmailCondition();
            BuildProcessID();
            return _builder.ToString();
        }
        #endregion

        #region * Private Methods

        #region Condition Builders

        private void BuildFileCondition()
        {
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecFilename, _iceFilePath));
        }

        private void GetFileInfo()
        {
            FileInfo fi = new FileInfo(_iceFilePath);
            // The name must contain a dot, because otherwise LastIndexOf returns -1 and Substring
            // throws. Only the last extension is cut, so Report.v2.ice gives Report.v2.
            _fileName = fi.Name.Substring(0, fi.Name.LastIndexOf("."));
            _folder = fi.DirectoryName;
        }

        private void GetOutputContentTable()
        {
            _contentTableFlag = _option.OutputContentTable ? ExecuteFlag.Enable : ExecuteFlag.Disable;
        }

        private void BuildSelectedContent()
        {
            // Primary-sheet mode walks the flat list of primary sheets; otherwise the tree of the
            // selected drill path is walked from its root.
            if (_option.ExtractPrimarySheet)
            {
                foreach (PrimarySheet primarySheet in _option.PrimarySheets)
                {
                    ProcessProfile(primarySheet.Profile, primarySheet.SheetID);
                }
            }
            else
            {
                DrillPath path = _option.DrillPaths[_option.SelectedDrillPathIndex];
                ProcessDrillPathNode(path.TreeNode);
            }

            // Raised when no visited profile was both selected and enabled, for example when the
            // PrimarySheets list is empty.
            if (!_isAnySheetChosen)
            {
                NoSheetChosenException e = new NoSheetChosenException();
                s_log.Error(e);
                throw e;
            }
        }

        /// <summary>
        /// Pre-order depth-first walk, so a node's sheet is added before its children's. For
        /// example, root A with children B and C gives {A}{B}{C} in the sheet lists.
        /// </summary>
        private void ProcessDrillPathNode(DrillPathNode node)
        {
            ProcessProfile(node.Profile, node.SheetID);

            foreach (DrillPathNode child in node.Children)
            {
                ProcessDrillPathNode(child);
            }
        }

        private void ProcessProfile(DrillProfile profile, string sheetID)
        {
            // A profile counts only when IsSelected and IsSelectedEnabled are both true. Its sheet
            // then goes to both sheet lists and its four output flags are examined.
            if (profile.IsSelected && profile.IsSelectedEnabled)
            {
                _isAnySheetChosen = true;

                _selectedSheetsBuilder.Append(string.Format(SELECTED_SHEETS_FORMAT, string.Empty, sheetID));
                _selectedOfficeSheetsBuilder.Append(string.Format(SELECTED_SHEETS_FORMAT, string.Empty, sheetID));

                ProcessOutput(profile.OutputWorkSheet, sheetID, OutputType.WORKSHEET);
                ProcessOutput(profile.OutputDocument, sheetID, OutputType.DOCUMENT);
                ProcessOutput(profile.OutputCube, sheetID, OutputType.CUBE);
                ProcessOutput(profile.OutputChart, sheetID, OutputType.CHART);
            }
            else
            {
                // An unselected sheet appears only in the Office sheet list, with the asterisk
                // prefix, and adds no output entries to any list.
                _selectedOfficeSheetsBuilder.Append(string.Format(SELECTED_SHEETS_FORMAT, ASTERISK, sheetID));
            }
        }

        private void ProcessOutput(bool selected, string sheetId, OutputType value)
        {
            // A chosen output goes to both output lists, and an unchosen one goes only to the
            // Office list with the asterisk prefix. For example, sheet S1 with only the chart
            // chosen adds one entry to the plain list and four to the Office list.
            if (selected)
            {
                _selectedOutputsBuilder.Append(string.Format(SELECTED_OUTPUTS_FORMAT, string.Empty, sheetId, (int)value));
                _selectedOfficeOutputsBuilder.Append(string.Format(SELECTED_OUTPUTS_FORMAT, string.Empty, sheetId, (int)value));
            }
            else
            {
                _selectedOfficeOutputsBuilder.Append(string.Format(SELECTED_OUTPUTS_FORMAT, ASTERISK, sheetId, (int)value));
            }
        }

        private void BuildExtractCondition()
        {
            // The mode is the reverse of ExtractPrimarySheet: Disable for primary sheets and
            // Enable for drill-path extraction, written as the enum's integer.
            ExecuteFlag mode = _option.ExtractPrimarySheet ? ExecuteFlag.Disable : ExecuteFlag.Enable;
            _builder.AppendLine(ICE_EXECUTE_PARAMS.FunctionExtract);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecExtractMode, (int)mode));
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecExtractLockedCells);
        }

        private void BuildExecuteDrillCondition()
        {
            // Stays empty in primary-sheet mode, so the drill path line is then formatted with an
            // empty macro ID.
            string macroID = string.Empty;

            if (!_option.ExtractPrimarySheet)
            {
                // Rejects a negative index, or one at or past DrillPaths.Length, with
                // DrillPathIndexOutOfRangeException.
                if (_option.SelectedDrillPathIndex < 0 || _option.SelectedDrillPathIndex >= _option.DrillPaths.Length)
                {
                    throw new DrillPathIndexOutOfRangeException();
                }
                macroID = _option.DrillPaths[_option.SelectedDrillPathIndex].MacroID;
            }

            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecDrillPath, macroID));
        }

        private void BuildArchiveCondition()
        {
            // This section and the logon and report desk sections write their settings lines
            // unchanged and take nothing from the option.
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecArchiveSave);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecArchiveSavePassword);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecArchiveSaveMode);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecArchiveSaveName);
        }

        private void BuildLogonCondition()
        {
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecUserLanguage);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPassword);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecLogonOverrideEnabled);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecLogonOverrideUserName);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecLogonOverridePassword);
        }

        private void BuildReportDeskCondition()
        {
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecIsReportDesk);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecReportDeskNode);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecReportDeskPath);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPublishToReportDesk);
        }

        private void BuildPromptCondition()
        {
            // An empty Prompts array disables prompting. The end marker is still written, just
            // with no prompt blocks before it.
            ExecuteFlag isPrompt = _option.Prompts.Length == 0 ? ExecuteFlag.Disable : ExecuteFlag.Enable;

            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECPROMPT, (int)isPrompt));

            // Each prompt adds five lines: its code, the fixed from and to type lines, and its
            // FilterFrom and FilterTo values.
            foreach (Prompt p in _option.Prompts)
            {
                _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.PromptCode, p.Code));
                _builder.AppendLine(ICE_EXECUTE_PARAMS.PromptTypeFrom);
                _builder.AppendLine(ICE_EXECUTE_PARAMS.PromptTypeTo);
                _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.PromptValueFrom, p.FilterFrom));
                _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.PromptValueTo, p.FilterTo));
            }

            // Each section's end marker receives the ActionType member name, obtained through
            // Enum.GetName.
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECEND, Enum.GetName(typeof(ActionType), ActionType.PROMPT)));
        }

        private void BuildSaveCondition()
        {
            _builder.AppendLine(ICE_EXECUTE_PARAMS.FunctionEXECSAVE);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECEND , Enum.GetName(typeof(ActionType), ActionType.SAVE)));
        }

        private void BuildPrintCondition()
        {
            // The print section writes fixed lines only and does not use the selection lists built
            // earlier.
            _builder.AppendLine(ICE_EXECUTE_PARAMS.FunctionEXECPRINT);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPRINTPrinterName);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPRINTOutputSelectedSheets);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPRINTSelectedSheets);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPRINTSelectedOutputs);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPRINTDontOutputTitlePage);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECEND , Enum.GetName(typeof(ActionType), ActionType.PRINT)));
        }

        private void BuildPDFCondition()
        {
            // OutputFormats is tested as a bit set, so PDF is enabled whenever its bit is present,
            // alongside any other formats.
            ExecuteFlag enable = (_option.OutputFormats & OutputFormat.PDF) == OutputFormat.PDF ? ExecuteFlag.Enable : ExecuteFlag.Disable;
            // This value feeds the DontOutputTitlePage line: requesting a content table gives
            // Disable there, and otherwise Enable.
            ExecuteFlag disable = _option.OutputContentTable ? ExecuteFlag.Disable : ExecuteFlag.Enable;
            // When PDF is off the file name is empty, yet the whole section, selection lists
            // included, is still written.
            string pdfFileName = (enable == ExecuteFlag.Disable) ? string.Empty : string.Format(PDF_EXTENSION, _folder, _fileName);

            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECPDF, (int)enable));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecPDFFilename, pdfFileName));
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPDFCompression);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecPDFOutputSelectedSheets);
            // A StringBuilder argument is formatted through its ToString, so all entries, e.g.
            // {S1}{S2}, go in as one text.
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecPDFSelectedSheets, _selectedSheetsBuilder));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecPDFSelectedOutputs, _selectedOutputsBuilder));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecPDFDontOutputTitlePage, (int)disable));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECEND, Enum.GetName(typeof(ActionType), ActionType.PDF)));
        }

        private void BuildHtmlCondition()
        {
            ExecuteFlag enable = (_option.OutputFormats & OutputFormat.HTML) == OutputFormat.HTML ? ExecuteFlag.Enable : ExecuteFlag.Disable;
            string htmlFileName = (enable == ExecuteFlag.Disable) ? string.Empty : string.Format(HTML_EXTENSION, _folder, _fileName);

            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECHTML, (int)enable));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecHTMLFilename, htmlFileName));
            // The title is the ICE file's base name, without folder or extension.
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecHTMLTitle, _fileName));
            // The drill tree and icon lines both follow the content table flag.
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecHTMLIncludeDrillTree, (int)_contentTableFlag));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecHTMLShowIcons, (int)_contentTableFlag));
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLLanguage);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLMaxLength);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLHeaderFilename);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLHeaderEnabled);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLHeaderDisplayInSepFrames);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLHeaderHeight);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLHeaderScrolling);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLFooterFilename);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLFooterEnabled);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLFooterDisplayInSepFrames);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLFooterHeight);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLFooterScrolling);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecHTMLOutputSelectedSheets);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecHTMLSelectedSheets, _selectedSheetsBuilder));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecHTMLSelectedOutputs, _selectedOutputsBuilder));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECEND, Enum.GetName(typeof(ActionType), ActionType.HTML)));
        }

        private void BuildOfficeCondition()
        {
            ExecuteFlag enable = (_option.OutputFormats & OutputFormat.MS_Office) == OutputFormat.MS_Office ? ExecuteFlag.Enable : ExecuteFlag.Disable;
            // The path ends in .* rather than a single extension, e.g. C:\data\Report.*.
            string officeFileName = (enable == ExecuteFlag.Disable) ? string.Empty : string.Format(OFFICE_EXTENSION, _folder, _fileName);

            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECOFFICE, (int)enable));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecOFFICEFilename, officeFileName));
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEIncludeCellCriteria);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEExcel5);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEWord5);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecOFFICEShowIcons, (int)_contentTableFlag));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecOFFICEShowTree, (int)_contentTableFlag));
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEProtect);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEOpen);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEMod);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEHeaderEnabled);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEHeaderApplyFormatting);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEHeaderCenter);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEHeaderLeft);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEHeaderRight);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEFooterEnabled);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEFooterApplyFormatting);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEFooterCenter);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEFooterLeft);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEFooterRight);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEOutputSelectedSheets);
            // Unlike PDF and HTML, the Office section gets the full lists, where unselected sheets
            // and outputs carry the asterisk prefix.
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecOFFICESelectedSheets, _selectedOfficeSheetsBuilder));
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.ExecOFFICESelectedOutputs, _selectedOfficeOutputsBuilder));
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEPaperSizeXL);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEPaperSizeWord);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICEPaperLandscape);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.ExecOFFICESuppressZero);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEXECEND, Enum.GetName(typeof(ActionType), ActionType.OFFICE)));
        }

        private void BuildEmailCondition()
        {
            // The email lines come straight from settings; nothing from the option is used.
            _builder.AppendLine(ICE_EXECUTE_PARAMS.FunctionEMAIL);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_SUBJECT);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_MESSAGE);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_HTML);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH_EXCEL);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH_EXEC_BOOK);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH_EXEC_EXCEL);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH_EXEC_WORD);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH_EXEC_HTML);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ATTACH_EXEC_PDF);
            _builder.AppendLine(ICE_EXECUTE_PARAMS.EMAIL_ZIP_ATTACH);
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.FunctionEND, Enum.GetName(typeof(ActionType), ActionType.EMAIL)));
        }

        private void BuildProcessID()
        {
            // Written last; the same uid value is passed to the execute call, tying this condition
            // to that run.
            _builder.AppendLine(string.Format(ICE_EXECUTE_PARAMS.UniqueProcessID, _uid));
        }
        #endregion

        #endregion
    }
}
