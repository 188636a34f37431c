/*
 * Builds a publishing-options dialog for an Excel workbook stored as a report node blob. The
 * constructor writes the blob to a temp file and opens it with XLSharp. It fills a sheet tree with
 * visible sheets and their single-area named ranges, and turns named ranges starting with
 * "prompt_" into prompt items. It then restores the last published choices from a buffer string.
 * The tree, the live-prompt list and the detail panel share _promptItems; a tree node's Tag holds
 * an index into that list. OK validates the controls and copies them into a new
 * ExcelPublishingOptions, which the caller reads through Options after the dialog closes; Options
 * stays null when the user cancels.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;

using Agora.ReportDesk.Documents.Excel.Debug;
using Agora.ReportDesk.Common;
using Agora.Common.XLSharp;
using Agora.ReportDesk.Data;
using Agora.Common.ExcelNumberFormat;

namespace Agora.ReportDesk.Documents.Excel.Publishing
{
    /// <summary>
    /// Modal form whose only output is the Options property; every path that closes it either
    /// leaves _options null or fills it completely in cmdOK_Click.
    /// </summary>
    public class frmExcelPublishingOptions : System.Windows.Forms.Form
    {
        

#region "Controls & Constructor"

        #region "Controls"

        /// <summary>
        /// Top-level nodes are visible sheets keyed "SI" plus the sheet index, with the sheet name
        /// as text; child nodes are named ranges, and check state on both levels decides what gets
        /// published.
        /// </summary>
        private System.Windows.Forms.TreeView tvSheets;
		private System.Windows.Forms.TabControl tcStatic;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;
        /// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
        private TabPage tabSelection;
        private TabPage tabStaticOptions;
        private CheckBox chkUsePrintAreas;
        private CheckBox chkAllowGrouping;
		private CheckBox chkAllowTextboxes;
		private CheckBox chkAllowCellComments;
		private CheckBox chkAllowImages;
        /// <summary>
        /// Supplies the page-break defaults and is passed to every ExcelPublishingOptions built or
        /// parsed here.
        /// </summary>
        private ReportDeskDefaultSettings _defaultSettings = null;
		/// <summary>
		/// Null until OK succeeds, and set back to null on every cancel path.
		/// </summary>
		private ExcelPublishingOptions _options =null;
		private CheckBox chkAllowCharts;
        private GroupBox groupBox2;
		private System.Windows.Forms.TabControl tabControlStaticOptions;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.TabPage tabPage3;
        private GroupBox groupBox1;
		private System.Windows.Forms.TextBox txtArchiveName;
		private System.Windows.Forms.CheckBox chkEnableArchive;
		private System.Windows.Forms.TabPage tabPage4;
		private System.Windows.Forms.GroupBox gbColumnPaging;
		private System.Windows.Forms.NumericUpDown udColumnsTillBreak;
		private System.Windows.Forms.GroupBox gbRowPaging;
		private System.Windows.Forms.NumericUpDown udRowsTillBreak;
        private CheckBox chkLive;
        private CheckBox chkStatic;
        private TabPage tabLivePublishing;
        /// <summary>
        /// Engine document handler used to translate the form, its title and the validation
        /// messages.
        /// </summary>
        private ExcelDocumentHandler doc = null;
        private SplitContainer splitContainer1;
        private TreeView tvLiveOutput;
        private GroupBox gbRangeDetails;
        private TextBox txtPromptTitle;
        private Label label1;
        private GroupBox gbPromptRange;
        private Label label3;
        private Label label2;
        private Label lblPromptRangeTo;
        private Label lblPromptRangeFrom;
        private GroupBox gbPromptSingle;
        private Label lblPromptValue;
        private Label label7;
		#endregion

		#region "Constructor"
   
		/// <summary>
		/// Loads the workbook, fills both trees, seeds the controls from default settings, then
		/// overlays the last published options when lastPublishBuffer is not empty.
		/// </summary>
		public frmExcelPublishingOptions(ReportDeskDefaultSettings defaultSettings, ReportDeskNode node, ReportDeskUser user,  ExcelDocumentHandler doc, string lastPublishBuffer)
		{
			InitializeComponent();
            this.doc = doc;
            _defaultSettings = defaultSettings;
             //Translate the Form
            doc.FireRequestEngineFormTranslation(this);
            this.Text = doc.TranslateValue(new TranslationRequest("@EXCEL_WBOOK"), "Excel Workbook") + " - " + doc.TranslateValue(new TranslationRequest("@PUBLISH_OPTS"), "Publish Options");

			
			// The workbook is held as binary blob data, so it is written to a temp file because
			// XLWorkbook.FromFile opens a path.
			ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
			string workbookFile = ReportDeskCommon.WriteDataToTempFile(blob.GetBinaryData("BLOB_DATA_KEY_PLACEHOLDER"), "ExcelWorkbook.xls");

			try
			{
				XLWorkbook book = XLWorkbook.FromFile(workbookFile, XLPopulateModes.MediumModeNoPopulate); 
				TreeNode tnSheet = null;

				for(int i = 0; i < book.WorkSheets.Count; i++)
				{
					// Hidden sheets get no tree node, so neither they nor their sheet-level ranges
					// can be selected; each visible sheet starts checked.
					if(book.WorkSheets[i].Settings.Visibility == XLVisibilityFlags.Visible)
					{
						// The "SI" + index key lets the workbook-level loop below find a sheet's
						// node from a range's SheetIndex.
						tnSheet = tvSheets.Nodes.Add("SI" + i, book.WorkSheets[i].Name);
						tnSheet.Checked = true;

						for(int j = 0; j < book.WorkSheets[i].NamedRanges.Count; j++)
						{
							// Names starting with print_area or print_title, in any case, are kept
							// out of the tree and are never offered as prompts.
							if(!book.WorkSheets[i].NamedRanges[j].Name.ToLower().StartsWith("print_area") &&
								!book.WorkSheets[i].NamedRanges[j].Name.ToLower().StartsWith("print_title"))
							{
                                // Only names made of exactly one area are listed; CheckNamedRange
                                // reads range[0] and depends on this.
                                if (book.WorkSheets[i].NamedRanges[j].Count == 1)
                                {
                                    tnSheet.Nodes.Add(book.WorkSheets[i].NamedRanges[j].Name);
                                    CheckNamedRange(book, book.WorkSheets[i].NamedRanges[j], false);
                                }
							}
						}
					}
				}
                // Workbook-level names are attached under the sheet their first area points at and
                // registered as global prompt candidates.
                for (int i = 0; i < book.NameRanges.Count; i++)
                {
                    if (book.NameRanges[i].Count == 1)
                    {
                        // The key lookup returns null when that sheet has no node, for example
                        // when it is hidden, so the Add throws and is swallowed; the range is
                        // still passed to CheckNamedRange.
                        try { tvSheets.Nodes["SI" + book.NameRanges[i][0].SheetIndex].Nodes.Add(book.NameRanges[i].Name); }
                        catch (Exception) { }
                        CheckNamedRange(book, book.NameRanges[i], true);
                    }
                }



				// The temp copy is deleted on success and on failure; after this point nothing
				// reads the workbook again.
				File.Delete(workbookFile);
			}
			catch(Exception ex)
			{
				File.Delete(workbookFile);
				throw new Exception("Failed To Load Excel File - " + ex.Message );
			}

			// The suggested archive name is the database-safe form of the hint and the current
			// time, with colons removed.
			this.txtArchiveName.Text = ReportDeskCommon.MakeDatabaseSafe(ReportDeskAccess.Hint,DateTime.Now).Replace(":","");

			// Archiving can only be switched on when the node has child nodes; otherwise the name
			// box is locked as well.
			chkEnableArchive.Enabled = ReportDeskData.NodeHasChildren(node.NodeID);
			if(!chkEnableArchive.Enabled)
			{
				txtArchiveName.Enabled = false;
			}

            // NumericUpDown.Value throws outside Minimum..Maximum, so out-of-range defaults are
            // clamped first, e.g. a default of 300 columns becomes 256 and 2 becomes 5.
            if (_defaultSettings.DefaultColumnsUntilPageBreak < udColumnsTillBreak.Minimum || _defaultSettings.DefaultColumnsUntilPageBreak > udColumnsTillBreak.Maximum)
            {
                udColumnsTillBreak.Value = Math.Max(udColumnsTillBreak.Minimum, Math.Min(udColumnsTillBreak.Maximum, (decimal)_defaultSettings.DefaultColumnsUntilPageBreak));
            }
            else
            {
                udColumnsTillBreak.Value = (decimal)_defaultSettings.DefaultColumnsUntilPageBreak;
            }

            // Same clamp for rows: a default of 5 becomes 10 and 20000 becomes 10000.
            if (_defaultSettings.DefaultRowsUntilPageBreak < udRowsTillBreak.Minimum || _defaultSettings.DefaultRowsUntilPageBreak > udRowsTillBreak.Maximum)
            {
                udRowsTillBreak.Value = Math.Max(udRowsTillBreak.Minimum, Math.Min(udRowsTillBreak.Maximum, (decimal)_defaultSettings.DefaultRowsUntilPageBreak));
            }
            else
            {
                udRowsTillBreak.Value = (decimal)_defaultSettings.DefaultRowsUntilPageBreak;
            }

            // Builds the live tree for the initial state; with chkLive unchecked this only clears
            // it and hides the details panel.
            DisplayLivePromptTree();

            // An empty buffer means nothing was published before, so the designer and default
            // values stay.
            if (lastPublishBuffer.Length == 0)
                return;
			try
			{
				ExcelPublishingOptions lastPublishedOptions = ExcelPublishingOptions.FromBuffer(lastPublishBuffer, defaultSettings);
				
				chkEnableArchive.Checked = lastPublishedOptions.ArchiveWorkbook;
                // Setting these check boxes fires their CheckedChanged handlers, which enable the
                // option panels and rebuild the live tree.
                chkLive.Checked = lastPublishedOptions.IsPublishLive;
                chkStatic.Checked = lastPublishedOptions.IsPublishStatic;
                chkUsePrintAreas.Checked = lastPublishedOptions.Options.UsePrintAreas;
                chkAllowTextboxes.Checked = lastPublishedOptions.Options.AllowTextBoxes;
                chkAllowImages.Checked = lastPublishedOptions.Options.AllowImages;
                chkAllowGrouping.Checked = lastPublishedOptions.Options.AllowGrouping;
                chkAllowCharts.Checked = lastPublishedOptions.Options.AllowCharts;
				// Restored page-break values are assigned without clamping, so any exception here
				// ends the restore in the catch below.
				udColumnsTillBreak.Value = lastPublishedOptions.ColumnsUntilPageBreak;
				udRowsTillBreak.Value = lastPublishedOptions.RowsUntilPageBreak;
				

				// All sheets are unchecked and then re-checked by name, so sheets saved earlier
				// but now missing are ignored; each Checked change fires AfterCheck and rebuilds
				// the live tree.
				for(int j = 0; j < tvSheets.Nodes.Count; j++)
					tvSheets.Nodes[j].Checked = false;

				for(int i = 0; i < lastPublishedOptions.SelectedSheetCount; i++)
				{
					for(int j = 0; j < tvSheets.Nodes.Count; j++)
					{
						if(tvSheets.Nodes[j].Text == lastPublishedOptions.GetSelectedSheetAt(i))
						{
							tvSheets.Nodes[j].Checked = true;
							break;
						}
					}
				}
                string currentSheetName, currentRangeName;
                int currentSheetIndex, currentRangeIndex;

				for(int i = 0; i < lastPublishedOptions.NamedRangeCount;i++)
				{
					// Each saved entry is "sheet_range" split at the first underscore, e.g.
					// "Sales_Totals" gives sheet "Sales" and range "Totals".
					currentSheetName = lastPublishedOptions.GetNamedRangeValueAt(i).Substring(0,lastPublishedOptions.GetNamedRangeValueAt(i).IndexOf("_"));
					currentRangeName = lastPublishedOptions.GetNamedRangeValueAt(i).Substring(lastPublishedOptions.GetNamedRangeValueAt(i).IndexOf("_") + 1);

					for(int j = 0; j < tvSheets.Nodes.Count; j++)
					{
						if(tvSheets.Nodes[j].Text == currentSheetName)
						{
							for(int k = 0; k < tvSheets.Nodes[j].Nodes.Count; k++)
							{
								if(tvSheets.Nodes[j].Nodes[k].Text == currentRangeName)
								{
									tvSheets.Nodes[j].Nodes[k].Checked = true;

									break;
								}
							}
							break;
						}
					}
				}

			
                // For each saved prompt, every prompt item on the same sheet with the same kind
                // and start cell, and for ranges also the same end cell, is re-enabled and given
                // the saved title.
                for (currentSheetIndex = 0; currentSheetIndex < lastPublishedOptions.RangesToPrompts.Count; currentSheetIndex++)
                {
                    for (currentRangeIndex = 0; currentRangeIndex < _promptItems.Count; currentRangeIndex++)
                    {
                        if( _promptItems[currentRangeIndex].SheetName == lastPublishedOptions.RangesToPrompts[currentSheetIndex].SheetName &&
                            lastPublishedOptions.RangesToPrompts[currentSheetIndex].IsRange == _promptItems[currentRangeIndex].IsRange &&
                            lastPublishedOptions.RangesToPrompts[currentSheetIndex].CellFrom == _promptItems[currentRangeIndex].CellReferenceFrom &&
                            (!lastPublishedOptions.RangesToPrompts[currentSheetIndex].IsRange || lastPublishedOptions.RangesToPrompts[currentSheetIndex].CellTo == _promptItems[currentRangeIndex].CellReferenceTo))
                        {
                                _promptItems[currentRangeIndex].IsEnabled = true;
                                _promptItems[currentRangeIndex].Title = lastPublishedOptions.RangesToPrompts[currentSheetIndex].Title;
                        }
                    }
                }
            }
			catch(Exception ee)
			{
				// A buffer that cannot be parsed or applied is reported, and the form stays open
				// with whatever was applied before the failure.
				MessageBox.Show(ee.Message);
			}
		}

        /// <summary>
        /// Named-range naming rule for prompts, compared case-insensitively: "prompt_X" is a
        /// single-cell prompt, and "prompt_X_from" with "prompt_X_to" form one range prompt called
        /// "prompt_X".
        /// </summary>
        const string PromptImportPrefix = "prompt_";
        const string PromptImportFromSuffix = "_from";
        const string PromptImportToSuffix = "_to";

        /// <summary>
        /// Filled only by CheckNamedRange during construction; tree node tags are indexes into this
        /// list, so it must not be reordered or shrunk afterwards.
        /// </summary>
        List<ExcelRangeToPromptItem> _promptItems = new List<ExcelRangeToPromptItem>();
        /// <summary>
        /// -1 means no prompt item is selected, so the detail-control handlers write nothing.
        /// </summary>
        int _selectedPromptItemIndex = -1;
        /// <summary>
        /// Turns one named range into a prompt item or merges it into an existing one; names
        /// without the prompt prefix and areas larger than one cell are ignored.
        /// </summary>
        private void CheckNamedRange(XLWorkbook workbook, XLNamedRange range, bool isGlobal)
        {
            try
            {
                if (range.Name.ToLower().StartsWith(PromptImportPrefix))
                {
                    // A prompt must point at a single cell; a multi-cell area returns without
                    // creating an item.
                    if (range[0].BottomRightColumn != range[0].TopLeftColumn ||
                        range[0].BottomRightRow != range[0].TopLeftRow)
                        return;

                    if (range.Name.ToLower().EndsWith(PromptImportFromSuffix))
                    {
                        // Strips the suffix to get the shared name, e.g. "prompt_Dates_from" (17
                        // chars) minus 5 gives "prompt_Dates", matched case-insensitively against
                        // existing items.
                        string name = range.Name.Substring(0, range.Name.Length - PromptImportFromSuffix.Length);
                        ExcelRangeToPromptItem item = null;
                        for (int i = 0; i < _promptItems.Count; i++)
                        {
                            if (_promptItems[i].Name.ToLower() == name.ToLower())
                            {
                                item = _promptItems[i];
                                // Finding an existing item means its "_to" half was seen earlier,
                                // so the pair becomes a range prompt.
                                item.IsRange = true;
                                break;
                            }
                        }
                        if (item == null)
                        {
                            item = new ExcelRangeToPromptItem();
                            item.Name = name;
                            item.IsRange = false;
                            item.IsGlobal = isGlobal;
                            item.SheetName = workbook.WorkSheets[range[0].SheetIndex].Name;
                            // A new item from a "_from" name starts with this cell as both ends;
                            // the "_to" half, if it comes later, overwrites the end.
                            item.CellReferenceTo = ExcelFunctions.ToCellReference(range[0].TopLeftRow + 1, range[0].TopLeftColumn + 1);
                            item.CellValueTo = workbook.WorkSheets[range[0].SheetIndex].GetCell(range[0].TopLeftRow, range[0].TopLeftColumn).Value.ToString();
                            // The default number is the list size plus one, so the third item
                            // created gets "AutoPrompt3" when no label cell is found.
                            GenerateTitle(item, workbook.WorkSheets[range[0].SheetIndex], range[0].TopLeftRow, range[0].TopLeftColumn, "AutoPrompt" + (_promptItems.Count + 1));

                            _promptItems.Add(item);
                        }

                        // Row and column from XLSharp are zero-based and 1 is added to each before
                        // building the reference, so row 1, column 1 is passed as (2, 2).
                        item.CellReferenceFrom = ExcelFunctions.ToCellReference(range[0].TopLeftRow + 1, range[0].TopLeftColumn + 1);
                        item.CellValueFrom = workbook.WorkSheets[range[0].SheetIndex].GetCell(range[0].TopLeftRow, range[0].TopLeftColumn).Value.ToString();

                    }
                    else if (range.Name.ToLower().EndsWith(PromptImportToSuffix))
                    {
                        string name = range.Name.Substring(0, range.Name.Length - PromptImportToSuffix.Length);
                        ExcelRangeToPromptItem item = null;
                        for (int i = 0; i < _promptItems.Count; i++)
                        {
                            if (_promptItems[i].Name.ToLower() == name.ToLower())
                            {
                                item = _promptItems[i];
                                item.IsRange = true;
                                break;
                            }
                        }
                        if (item == null)
                        {
                            item = new ExcelRangeToPromptItem();
                            item.Name = name;

                            // When the "_to" half is seen first the title is the numbered default
                            // and no neighbouring label is looked up; the start cell is
                            // provisional until the "_from" half arrives.
                            item.Title = "AutoPrompt" + (_promptItems.Count + 1);
                            item.IsGlobal = isGlobal;
                            item.IsRange = false;
                            item.SheetName = workbook.WorkSheets[range[0].SheetIndex].Name;
                            item.CellReferenceFrom = ExcelFunctions.ToCellReference(range[0].TopLeftRow + 1, range[0].TopLeftColumn + 1);
                            item.CellValueFrom = workbook.WorkSheets[range[0].SheetIndex].GetCell(range[0].TopLeftRow, range[0].TopLeftColumn).Value.ToString();

                            _promptItems.Add(item);
                        }
                        item.CellReferenceTo = ExcelFunctions.ToCellReference(range[0].TopLeftRow + 1, range[0].TopLeftColumn + 1);
                        item.CellValueTo = workbook.WorkSheets[range[0].SheetIndex].GetCell(range[0].TopLeftRow, range[0].TopLeftColumn).Value.ToString();
                    }
                    else
                    {
                        // A prompt name without either suffix always creates a new single-cell
                        // item, even if another item has the same name.
                        ExcelRangeToPromptItem item = new ExcelRangeToPromptItem();
                        item.Name = range.Name;
                        item.IsRange = false;
                        item.SheetName = workbook.WorkSheets[range[0].SheetIndex].Name;
                        item.IsGlobal = isGlobal;
                        item.CellReferenceFrom = ExcelFunctions.ToCellReference(range[0].TopLeftRow + 1, range[0].TopLeftColumn + 1);
                        item.CellValueFrom = workbook.WorkSheets[range[0].SheetIndex].GetCell(range[0].TopLeftRow, range[0].TopLeftColumn).Value.ToString();
                        GenerateTitle(item, workbook.WorkSheets[range[0].SheetIndex], range[0].TopLeftRow, range[0].TopLeftColumn, "AutoPrompt" + (_promptItems.Count + 1));

                        _promptItems.Add(item);

                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure while reading a range only logs to the console, so that range simply
                // yields no prompt item.
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Picks a label for a prompt cell: the cell to its left if defined and not a formula, else
        /// the cell above under the same rule, else defaultName; any exception also falls back to
        /// defaultName.
        /// </summary>
        private static void GenerateTitle(ExcelRangeToPromptItem item, XLWorksheet sheet, int row, int column,string defaultName)
        {
            try
            {
                // Cells whose formula text starts with "=" are skipped so computed values are not
                // used as labels.
                if (sheet.IsCellDefined(row, column - 1) && !sheet.GetCell(row, column - 1).Formula.StartsWith("="))
                {
                    item.Title = sheet.GetCell(row, column - 1).Value.ToString();
                }
                else if (sheet.IsCellDefined(row - 1, column) && !sheet.GetCell(row - 1, column).Formula.StartsWith("="))
                {
                    item.Title = sheet.GetCell(row - 1, column).Value.ToString();
                }
                else
                {
                    item.Title = defaultName;
                }
            }
            catch (Exception)
            {
                item.Title = defaultName;
            }
        }

        /// <summary>
        /// Toggles whether the selected live-tree item is published as a prompt; its handler writes
        /// into _promptItems.
        /// </summary>
        private CheckBox chkConvertToPrompt;
   		#endregion
#endregion

        #region "properties"

        /// <summary>
        /// Read by the caller after the dialog closes: a filled options object after a successful
        /// OK, otherwise null.
        /// </summary>
        public ExcelPublishingOptions Options
		{
			get
			{
				return _options;
			}
		}
		#endregion
  
		#region "Destructor"
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
        protected override void Dispose( bool disposing )
		{
			// Disposes designer components only for explicit disposal, not during finalization.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
        #endregion

		#region "Designer generated initialization code"
        /// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmExcelPublishingOptions));
            this.tvSheets = new System.Windows.Forms.TreeView();
            this.tcStatic = new System.Windows.Forms.TabControl();
            this.tabSelection = new System.Windows.Forms.TabPage();
            this.tabStaticOptions = new System.Windows.Forms.TabPage();
            this.tabControlStaticOptions = new System.Windows.Forms.TabControl();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.chkUsePrintAreas = new System.Windows.Forms.CheckBox();
            this.chkAllowGrouping = new System.Windows.Forms.CheckBox();
            this.chkAllowTextboxes = new System.Windows.Forms.CheckBox();
            this.chkAllowCellComments = new System.Windows.Forms.CheckBox();
            this.chkAllowImages = new System.Windows.Forms.CheckBox();
            this.chkAllowCharts = new System.Windows.Forms.CheckBox();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.txtArchiveName = new System.Windows.Forms.TextBox();
            this.chkEnableArchive = new System.Windows.Forms.CheckBox();
            this.tabPage4 = new System.Windows.Forms.TabPage();
            this.gbColumnPaging = new System.Windows.Forms.GroupBox();
            this.udColumnsTillBreak = new System.Windows.Forms.NumericUpDown();
            this.gbRowPaging = new System.Windows.Forms.GroupBox();
            this.udRowsTillBreak = new System.Windows.Forms.NumericUpDown();
            this.tabLivePublishing = new System.Windows.Forms.TabPage();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.tvLiveOutput = new System.Windows.Forms.TreeView();
            this.gbRangeDetails = new System.Windows.Forms.GroupBox();
            this.gbPromptSingle = new System.Windows.Forms.GroupBox();
            this.lblPromptValue = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.txtPromptTitle = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.gbPromptRange = new System.Windows.Forms.GroupBox();
            this.lblPromptRangeTo = new System.Windows.Forms.Label();
            this.lblPromptRangeFrom = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.chkConvertToPrompt = new System.Windows.Forms.CheckBox();
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.chkLive = new System.Windows.Forms.CheckBox();
            this.chkStatic = new System.Windows.Forms.CheckBox();
            this.tcStatic.SuspendLayout();
            this.tabSelection.SuspendLayout();
            this.tabStaticOptions.SuspendLayout();
            this.tabControlStaticOptions.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tabPage3.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.tabPage4.SuspendLayout();
            this.gbColumnPaging.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udColumnsTillBreak)).BeginInit();
            this.gbRowPaging.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udRowsTillBreak)).BeginInit();
            this.tabLivePublishing.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.gbRangeDetails.SuspendLayout();
            this.gbPromptSingle.SuspendLayout();
            this.gbPromptRange.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvSheets
            // 
            this.tvSheets.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tvSheets.CheckBoxes = true;
            this.tvSheets.Location = new System.Drawing.Point(8, 8);
            this.tvSheets.Name = "tvSheets";
            this.tvSheets.Size = new System.Drawing.Size(403, 272);
            this.tvSheets.TabIndex = 0;
            this.tvSheets.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvSheets_AfterCheck);
            // 
            // tcStatic
            // 
            this.tcStatic.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tcStatic.Controls.Add(this.tabSelection);
            this.tcStatic.Controls.Add(this.tabStaticOptions);
            this.tcStatic.Controls.Add(this.tabLivePublishing);
            this.tcStatic.Location = new System.Drawing.Point(9, 93);
            this.tcStatic.Name = "tcStatic";
            this.tcStatic.SelectedIndex = 0;
            this.tcStatic.Size = new System.Drawing.Size(427, 312);
            this.tcStatic.TabIndex = 1;
            // 
            // tabSelection
            // 
            this.tabSelection.Controls.Add(this.tvSheets);
            this.tabSelection.Location = new System.Drawing.Point(4, 22);
            this.tabSelection.Name = "tabSelection";
            this.tabSelection.Size = new System.Drawing.Size(419, 286);
            this.tabSelection.TabIndex = 0;
            this.tabSelection.Tag = "@SHEET_SELECT";
            this.tabSelection.Text = "Sheet Selection";
            this.tabSelection.UseVisualStyleBackColor = true;
            // 
            // tabStaticOptions
            // 
            this.tabStaticOptions.Controls.Add(this.tabControlStaticOptions);
            this.tabStaticOptions.Location = new System.Drawing.Point(4, 22);
            this.tabStaticOptions.Name = "tabStaticOptions";
            this.tabStaticOptions.Size = new System.Drawing.Size(419, 286);
            this.tabStaticOptions.TabIndex = 2;
            this.tabStaticOptions.Tag = "@PUBLISH_STATIC";
            this.tabStaticOptions.Text = "Static Publishing";
            this.tabStaticOptions.UseVisualStyleBackColor = true;
            // 
            // tabControlStaticOptions
            // 
            this.tabControlStaticOptions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControlStaticOptions.Controls.Add(this.tabPage2);
            this.tabControlStaticOptions.Controls.Add(this.tabPage3);
            this.tabControlStaticOptions.Controls.Add(this.tabPage4);
            this.tabControlStaticOptions.Enabled = false;
            this.tabControlStaticOptions.Location = new System.Drawing.Point(3, 3);
            this.tabControlStaticOptions.Name = "tabControlStaticOptions";
            this.tabControlStaticOptions.SelectedIndex = 0;
            this.tabControlStaticOptions.Size = new System.Drawing.Size(413, 280);
            this.tabControlStaticOptions.TabIndex = 6;
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.chkUsePrintAreas);
            this.tabPage2.Controls.Add(this.chkAllowGrouping);
            this.tabPage2.Controls.Add(this.chkAllowCharts);
            this.tabPage2.Controls.Add(this.chkAllowCellComments);
            this.tabPage2.Controls.Add(this.chkAllowImages);
            this.tabPage2.Controls.Add(this.chkAllowTextboxes);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(405, 254);
            this.tabPage2.TabIndex = 0;
            this.tabPage2.Tag = "@OPTIONS";
            this.tabPage2.Text = "Options";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // chkUsePrintAreas
            // 
            this.chkUsePrintAreas.AutoSize = true;
            this.chkUsePrintAreas.Checked = true;
            this.chkUsePrintAreas.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkUsePrintAreas.Location = new System.Drawing.Point(6, 6);
            this.chkUsePrintAreas.Name = "chkUsePrintAreas";
            this.chkUsePrintAreas.Size = new System.Drawing.Size(99, 17);
            this.chkUsePrintAreas.TabIndex = 0;
            this.chkUsePrintAreas.Tag = "@USE_PRINT_AREA";
            this.chkUsePrintAreas.Text = "Use Print Areas";
            this.chkUsePrintAreas.UseVisualStyleBackColor = true;
            // 
            // chkAllowGrouping
            // 
            this.chkAllowGrouping.AutoSize = true;
            this.chkAllowGrouping.Location = new System.Drawing.Point(6, 121);
            this.chkAllowGrouping.Name = "chkAllowGrouping";
            this.chkAllowGrouping.Size = new System.Drawing.Size(97, 17);
            this.chkAllowGrouping.TabIndex = 5;
            this.chkAllowGrouping.Tag = "@ALLOW% +@GROUPING";
            this.chkAllowGrouping.Text = "Allow Grouping";
            this.chkAllowGrouping.UseVisualStyleBackColor = true;
            // 
            // chkAllowTextboxes
            // 
            this.chkAllowTextboxes.AutoSize = true;
            this.chkAllowTextboxes.Checked = true;
            this.chkAllowTextboxes.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkAllowTextboxes.Location = new System.Drawing.Point(6, 75);
            this.chkAllowTextboxes.Name = "chkAllowTextboxes";
            this.chkAllowTextboxes.Size = new System.Drawing.Size(103, 17);
            this.chkAllowTextboxes.TabIndex = 3;
            this.chkAllowTextboxes.Tag = "@TEXTBOX_ALLOW";
            this.chkAllowTextboxes.Text = "Allow Textboxes";
            this.chkAllowTextboxes.UseVisualStyleBackColor = true;
            // 
            // chkAllowCellComments
            // 
            this.chkAllowCellComments.AutoSize = true;
            this.chkAllowCellComments.Checked = true;
            this.chkAllowCellComments.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkAllowCellComments.Location = new System.Drawing.Point(6, 98);
            this.chkAllowCellComments.Name = "chkAllowCellComments";
            this.chkAllowCellComments.Size = new System.Drawing.Size(123, 17);
            this.chkAllowCellComments.TabIndex = 4;
            this.chkAllowCellComments.Tag = "@ALLOW% +@COMMENTS";
            this.chkAllowCellComments.Text = "Allow Cell Comments";
            this.chkAllowCellComments.UseVisualStyleBackColor = true;
            // 
            // chkAllowImages
            // 
            this.chkAllowImages.AutoSize = true;
            this.chkAllowImages.Checked = true;
            this.chkAllowImages.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkAllowImages.Location = new System.Drawing.Point(6, 29);
            this.chkAllowImages.Name = "chkAllowImages";
            this.chkAllowImages.Size = new System.Drawing.Size(88, 17);
            this.chkAllowImages.TabIndex = 1;
            this.chkAllowImages.Tag = "@ALLOW% +@IMAGES";
            this.chkAllowImages.Text = "Allow Images";
            this.chkAllowImages.UseVisualStyleBackColor = true;
            // 
            // chkAllowCharts
            // 
            this.chkAllowCharts.AutoSize = true;
            this.chkAllowCharts.Checked = true;
            this.chkAllowCharts.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkAllowCharts.Location = new System.Drawing.Point(6, 52);
            this.chkAllowCharts.Name = "chkAllowCharts";
            this.chkAllowCharts.Size = new System.Drawing.Size(84, 17);
            this.chkAllowCharts.TabIndex = 2;
            this.chkAllowCharts.Tag = "@ALLOW% +@CHARTS";
            this.chkAllowCharts.Text = "Allow Charts";
            this.chkAllowCharts.UseVisualStyleBackColor = true;
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.groupBox1);
            this.tabPage3.Controls.Add(this.chkEnableArchive);
            this.tabPage3.Location = new System.Drawing.Point(4, 22);
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage3.Size = new System.Drawing.Size(405, 254);
            this.tabPage3.TabIndex = 1;
            this.tabPage3.Tag = "@ARCHIVE";
            this.tabPage3.Text = "Archiving";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.txtArchiveName);
            this.groupBox1.Location = new System.Drawing.Point(19, 36);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(380, 56);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Tag = "@ARCHIVE_NAME";
            this.groupBox1.Text = "Archive Name";
            // 
            // txtArchiveName
            // 
            this.txtArchiveName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtArchiveName.Enabled = false;
            this.txtArchiveName.Location = new System.Drawing.Point(8, 24);
            this.txtArchiveName.Name = "txtArchiveName";
            this.txtArchiveName.Size = new System.Drawing.Size(364, 20);
            this.txtArchiveName.TabIndex = 0;
            // 
            // chkEnableArchive
            // 
            this.chkEnableArchive.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.chkEnableArchive.Location = new System.Drawing.Point(6, 6);
            this.chkEnableArchive.Name = "chkEnableArchive";
            this.chkEnableArchive.Size = new System.Drawing.Size(380, 24);
            this.chkEnableArchive.TabIndex = 0;
            this.chkEnableArchive.Tag = "@ENABLED";
            this.chkEnableArchive.Text = "Enabled";
            this.chkEnableArchive.CheckedChanged += new System.EventHandler(this.chkEnableArchive_CheckedChanged);
           // 
            // tabPage4
            // 
            this.tabPage4.Controls.Add(this.gbColumnPaging);
            this.tabPage4.Controls.Add(this.gbRowPaging);
            this.tabPage4.Location = new System.Drawing.Point(4, 22);
            this.tabPage4.Name = "tabPage4";
            this.tabPage4.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage4.Size = new System.Drawing.Size(405, 254);
            this.tabPage4.TabIndex = 2;
            this.tabPage4.Tag = "@PAGING_OUTPUT";
            this.tabPage4.Text = "Paging";
            this.tabPage4.UseVisualStyleBackColor = true;
            // 
            // gbColumnPaging
            // 
            this.gbColumnPaging.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbColumnPaging.Controls.Add(this.udColumnsTillBreak);
            this.gbColumnPaging.Location = new System.Drawing.Point(7, 68);
            this.gbColumnPaging.Name = "gbColumnPaging";
            this.gbColumnPaging.Size = new System.Drawing.Size(391, 59);
            this.gbColumnPaging.TabIndex = 1;
            this.gbColumnPaging.TabStop = false;
            this.gbColumnPaging.Tag = "@PAGEBREAK_COLS";
            this.gbColumnPaging.Text = "Columns Until A Page Break";
            // 
            // udColumnsTillBreak
            // 
            this.udColumnsTillBreak.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.udColumnsTillBreak.Location = new System.Drawing.Point(8, 24);
            this.udColumnsTillBreak.Maximum = new decimal(new int[] {
            256,
            0,
            0,
            0});
            this.udColumnsTillBreak.Minimum = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.udColumnsTillBreak.Name = "udColumnsTillBreak";
            this.udColumnsTillBreak.Size = new System.Drawing.Size(375, 20);
            this.udColumnsTillBreak.TabIndex = 0;
            this.udColumnsTillBreak.Value = new decimal(new int[] {
            5,
            0,
            0,
            0});
            // 
            // gbRowPaging
            // 
            this.gbRowPaging.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbRowPaging.Controls.Add(this.udRowsTillBreak);
            this.gbRowPaging.Location = new System.Drawing.Point(7, 6);
            this.gbRowPaging.Name = "gbRowPaging";
            this.gbRowPaging.Size = new System.Drawing.Size(391, 56);
            this.gbRowPaging.TabIndex = 0;
            this.gbRowPaging.TabStop = false;
            this.gbRowPaging.Tag = "@PAGEBREAK_ROWS";
            this.gbRowPaging.Text = "Rows Until A Page Break";
            // 
            // udRowsTillBreak
            // 
            this.udRowsTillBreak.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.udRowsTillBreak.Location = new System.Drawing.Point(8, 24);
            this.udRowsTillBreak.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.udRowsTillBreak.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.udRowsTillBreak.Name = "udRowsTillBreak";
            this.udRowsTillBreak.Size = new System.Drawing.Size(375, 20);
            this.udRowsTillBreak.TabIndex = 0;
            this.udRowsTillBreak.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // tabLivePublishing
            // 
            this.tabLivePublishing.Controls.Add(this.splitContainer1);
            this.tabLivePublishing.Location = new System.Drawing.Point(4, 22);
            this.tabLivePublishing.Name = "tabLivePublishing";
            this.tabLivePublishing.Padding = new System.Windows.Forms.Padding(3);
            this.tabLivePublishing.Size = new System.Drawing.Size(419, 286);
            this.tabLivePublishing.TabIndex = 3;
            this.tabLivePublishing.Text = "Live Publishing";
            this.tabLivePublishing.UseVisualStyleBackColor = true;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Enabled = false;
            this.splitContainer1.Location = new System.Drawing.Point(3, 3);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.tvLiveOutput);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.gbRangeDetails);
            this.splitContainer1.Size = new System.Drawing.Size(413, 280);
            this.splitContainer1.SplitterDistance = 180;
            this.splitContainer1.TabIndex = 0;
            // 
            // tvLiveOutput
            // 
            this.tvLiveOutput.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvLiveOutput.Location = new System.Drawing.Point(0, 0);
            this.tvLiveOutput.Name = "tvLiveOutput";
            this.tvLiveOutput.Size = new System.Drawing.Size(180, 280);
            this.tvLiveOutput.TabIndex = 0;
            this.tvLiveOutput.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvLiveOutput_AfterSelect);
            // 
            // gbRangeDetails
            // 
            this.gbRangeDetails.Controls.Add(this.gbPromptSingle);
            this.gbRangeDetails.Controls.Add(this.txtPromptTitle);
            this.gbRangeDetails.Controls.Add(this.label1);
            this.gbRangeDetails.Controls.Add(this.gbPromptRange);
            this.gbRangeDetails.Controls.Add(this.chkConvertToPrompt);
            this.gbRangeDetails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbRangeDetails.Location = new System.Drawing.Point(0, 0);
            this.gbRangeDetails.Name = "gbRangeDetails";
            this.gbRangeDetails.Size = new System.Drawing.Size(229, 280);
            this.gbRangeDetails.TabIndex = 0;
            this.gbRangeDetails.TabStop = false;
            this.gbRangeDetails.Text = "Range Details";
            // 
            // gbPromptSingle
            // 
            this.gbPromptSingle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbPromptSingle.Controls.Add(this.lblPromptValue);
            this.gbPromptSingle.Controls.Add(this.label7);
            this.gbPromptSingle.Location = new System.Drawing.Point(12, 84);
            this.gbPromptSingle.Name = "gbPromptSingle";
            this.gbPromptSingle.Size = new System.Drawing.Size(211, 51);
            this.gbPromptSingle.TabIndex = 4;
            this.gbPromptSingle.TabStop = false;
            this.gbPromptSingle.Text = "Prompt Value";
            // 
            // lblPromptValue
            // 
            this.lblPromptValue.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPromptValue.Location = new System.Drawing.Point(63, 25);
            this.lblPromptValue.Name = "lblPromptValue";
            this.lblPromptValue.Size = new System.Drawing.Size(140, 18);
            this.lblPromptValue.TabIndex = 2;
            this.lblPromptValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(12, 23);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(47, 23);
            this.label7.TabIndex = 0;
            this.label7.Text = "Value:";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // txtPromptTitle
            // 
            this.txtPromptTitle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtPromptTitle.Location = new System.Drawing.Point(14, 58);
            this.txtPromptTitle.Name = "txtPromptTitle";
            this.txtPromptTitle.Size = new System.Drawing.Size(207, 20);
            this.txtPromptTitle.TabIndex = 3;
            this.txtPromptTitle.TextChanged += new System.EventHandler(this.txtPromptTitle_TextChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(9, 42);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(27, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Title";
            // 
            // gbPromptRange
            // 
            this.gbPromptRange.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbPromptRange.Controls.Add(this.lblPromptRangeTo);
            this.gbPromptRange.Controls.Add(this.lblPromptRangeFrom);
            this.gbPromptRange.Controls.Add(this.label3);
            this.gbPromptRange.Controls.Add(this.label2);
            this.gbPromptRange.Location = new System.Drawing.Point(12, 84);
            this.gbPromptRange.Name = "gbPromptRange";
            this.gbPromptRange.Size = new System.Drawing.Size(209, 76);
            this.gbPromptRange.TabIndex = 1;
            this.gbPromptRange.TabStop = false;
            this.gbPromptRange.Text = "Prompt Range";
            // 
            // lblPromptRangeTo
            // 
            this.lblPromptRangeTo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPromptRangeTo.Location = new System.Drawing.Point(65, 48);
            this.lblPromptRangeTo.Name = "lblPromptRangeTo";
            this.lblPromptRangeTo.Size = new System.Drawing.Size(138, 18);
            this.lblPromptRangeTo.TabIndex = 3;
            this.lblPromptRangeTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblPromptRangeFrom
            // 
            this.lblPromptRangeFrom.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPromptRangeFrom.Location = new System.Drawing.Point(65, 25);
            this.lblPromptRangeFrom.Name = "lblPromptRangeFrom";
            this.lblPromptRangeFrom.Size = new System.Drawing.Size(138, 18);
            this.lblPromptRangeFrom.TabIndex = 2;
            this.lblPromptRangeFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(6, 46);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(53, 23);
            this.label3.TabIndex = 1;
            this.label3.Text = "To:";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(12, 23);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(47, 23);
            this.label2.TabIndex = 0;
            this.label2.Text = "From:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // chkConvertToPrompt
            // 
            this.chkConvertToPrompt.AutoSize = true;
            this.chkConvertToPrompt.Location = new System.Drawing.Point(14, 22);
            this.chkConvertToPrompt.Name = "chkConvertToPrompt";
            this.chkConvertToPrompt.Size = new System.Drawing.Size(110, 17);
            this.chkConvertToPrompt.TabIndex = 0;
            this.chkConvertToPrompt.Text = "Convert to prompt";
            this.chkConvertToPrompt.UseVisualStyleBackColor = true;
            this.chkConvertToPrompt.CheckedChanged += new System.EventHandler(this.chkConvertToPrompt_CheckedChanged);
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.Location = new System.Drawing.Point(220, 413);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(104, 24);
            this.cmdOK.TabIndex = 2;
            this.cmdOK.Tag = "@OK&";
            this.cmdOK.Text = "&OK";
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.Location = new System.Drawing.Point(332, 413);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(104, 24);
            this.cmdCancel.TabIndex = 3;
            this.cmdCancel.Tag = "@CANCEL&";
            this.cmdCancel.Text = "&Cancel";
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox2.Controls.Add(this.chkLive);
            this.groupBox2.Controls.Add(this.chkStatic);
            this.groupBox2.Location = new System.Drawing.Point(12, 12);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(420, 71);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Tag = "@PUBLISH_SELTYP";
            this.groupBox2.Text = "Published workbook type";
            // 
            // chkLive
            // 
            this.chkLive.AutoSize = true;
            this.chkLive.Location = new System.Drawing.Point(8, 47);
            this.chkLive.Name = "chkLive";
            this.chkLive.Size = new System.Drawing.Size(46, 17);
            this.chkLive.TabIndex = 1;
            this.chkLive.Tag = "@REPORT_LIVE";
            this.chkLive.Text = "Live";
            this.chkLive.UseVisualStyleBackColor = true;
            this.chkLive.CheckedChanged += new System.EventHandler(this.chkLive_CheckedChanged);
            // 
            // chkStatic
            // 
            this.chkStatic.AutoSize = true;
            this.chkStatic.Location = new System.Drawing.Point(8, 22);
            this.chkStatic.Name = "chkStatic";
            this.chkStatic.Size = new System.Drawing.Size(53, 17);
            this.chkStatic.TabIndex = 0;
            this.chkStatic.Tag = "@REPORT_STATIC";
            this.chkStatic.Text = "Static";
            this.chkStatic.UseVisualStyleBackColor = true;
            this.chkStatic.CheckedChanged += new System.EventHandler(this.chkStatic_CheckedChanged);
            // 
            // frmExcelPublishingOptions
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(444, 443);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.tcStatic);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(272, 264);
            this.Name = "frmExcelPublishingOptions";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Excel Workbook Publish Setup";
            this.tcStatic.ResumeLayout(false);
            this.tabSelection.ResumeLayout(false);
            this.tabStaticOptions.ResumeLayout(false);
            this.tabControlStaticOptions.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            this.tabPage3.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.tabPage4.ResumeLayout(false);
            this.gbColumnPaging.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.udColumnsTillBreak)).EndInit();
            this.gbRowPaging.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.udRowsTillBreak)).EndInit();
            this.tabLivePublishing.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.gbRangeDetails.ResumeLayout(false);
            this.gbRangeDetails.PerformLayout();
            this.gbPromptSingle.ResumeLayout(false);
            this.gbPromptRange.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);

        }
		#endregion

		#region "Event handlers"

		/// <summary>
		/// Clears _options before closing so the caller sees the dialog as cancelled; cmdOK_Click
		/// also calls this when the user cancels the page-break warning.
		/// </summary>
		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			try
			{
				_options = null;
				this.Close();
				this.Dispose();
			}
			catch(Exception ee)
			{
				MessageBox.Show(this, "Error Handling Enable Archive Check Change.\r\n" + ee.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void chkEnableArchive_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				// The archive name can only be edited while archiving is checked.
				txtArchiveName.Enabled = chkEnableArchive.Checked;
			}
			catch(Exception ee)
			{
				MessageBox.Show(this, "Error Handling Enable Archive Check Change.\r\n" + ee.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// Validates the live prompt titles and the archive name, builds _options from the
		/// controls, warns about large page breaks, and closes only when at least one sheet or
		/// range is selected.
		/// </summary>
		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			try
			{
                TranslationRequest req;
                string enteredValueNames = "";
                int value;

                // At least one of static or live publishing has to be chosen before anything else
                // is checked.
                if (!chkStatic.Checked && !chkLive.Checked)
                {
                    System.Windows.Forms.MessageBox.Show("Select At Least 1 publish Mode");
                    return;
                }

                if (chkLive.Checked)
                {
                    for (int i = 0; i < _promptItems.Count; i++)
                    {
                        // Only prompts switched on for conversion are validated and later
                        // exported.
                        if (!_promptItems[i].IsEnabled)
                            continue;
                        // Titles may not contain spaces or the listed punctuation, including "_"
                        // and "-", and may not parse as an int, so "Region_1" and "123" are
                        // rejected while "Region1" passes.
                        if (_promptItems[i].Title.IndexOfAny("` ~!@#$%^&*()_+-=[]\\{}|:\";',.<>/?".ToCharArray()) != -1 || int.TryParse(_promptItems[i].Title, out value))
                        {
                            req = new TranslationRequest("@INVALID_GEN2",true);
                            req.AddParameter(_promptItems[i].Title, false);
                            MessageBox.Show(this, doc.TranslateValue(req, _promptItems[i].Title + " is invalid") + "\r\n" + doc.TranslateValue(new TranslationRequest("@VALID_FLW_CHAR",true), "Only the following characters are valid") + "\r\nA-Z, a-z,0-9", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }

                        // Names seen so far are kept as ",A,,B," so a whole-title match is found
                        // by searching for ",Title,", e.g. a second "Region" finds ",Region,"; the
                        // comparison is case-sensitive.
                        if (enteredValueNames.IndexOf("," + _promptItems[i].Title + ",") != -1)
                        {
                            req = new TranslationRequest("@EXISTS_NAM_AL%",true);
                            req.AddParameter("@PROMPT", true);
                            req.AddParameter(_promptItems[i].Title, false);
                            MessageBox.Show(this, doc.TranslateValue(req, "A Prompt named '" + _promptItems[i].Title + "' already exists"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                        enteredValueNames += "," + _promptItems[i].Title + ",";
                    }
                }

				// A static publish with archiving on needs a name; Cancel in the prompt dismisses
				// the whole dialog without options, and OK returns to editing.
				if(chkStatic.Checked && chkEnableArchive.Checked && txtArchiveName.Text.Trim().Length == 0)
				{
					if(MessageBox.Show(this, "Enter an archive name", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OKCancel,MessageBoxIcon.Warning).Equals(DialogResult.Cancel))
					{ 
						_options = null;
						this.Close();
						this.Dispose();
						return;
					}
					else
					{
						return;
					}
				}

                // A fresh options object is built on every attempt, so a return after this point
                // leaves _options filled while the form stays open.
                _options = new ExcelPublishingOptions(_defaultSettings);

                _options.IsPublishLive = chkLive.Checked;
                _options.IsPublishStatic = chkStatic.Checked;

				int totalSelected = 0;

				// Each checked sheet and each checked named range adds one to totalSelected; a
				// checked range under an unchecked sheet also registers a placeholder for that
				// sheet.
				for(int i = 0; i < tvSheets.Nodes.Count;i++)
				{
					if(tvSheets.Nodes[i].Checked)
					{
						_options.AddSheet(tvSheets.Nodes[i].Text);
						totalSelected++;
					}

					for(int j = 0; j < tvSheets.Nodes[i].Nodes.Count;j++)
					{
						if(tvSheets.Nodes[i].Nodes[j].Checked)
						{
							_options.AddNamedRange(tvSheets.Nodes[i].Text,tvSheets.Nodes[i].Nodes[j].Text);
							totalSelected++;
                            if (!tvSheets.Nodes[i].Checked)
                                _options.AddPlaceHolder(tvSheets.Nodes[i].Text);
						}
					}
				}

                // Archive, content, debug and page-break settings are only copied for static
                // publishing; a live-only publish keeps the constructor defaults for them.
                if (chkStatic.Checked)
                {
                    _options.ArchiveName = txtArchiveName.Text;
                    _options.ArchiveWorkbook = chkEnableArchive.Checked;
                    _options.Options.AllowCellComments = chkAllowCellComments.Checked;
                    _options.Options.AllowGrouping = chkAllowGrouping.Checked;
                    _options.Options.AllowImages = chkAllowImages.Checked;
                    _options.Options.AllowCharts = chkAllowCharts.Checked;
                    _options.Options.AllowTextBoxes = chkAllowTextboxes.Checked;
                    _options.Options.DebugMode = ExcelDebugModes.Instance.ExcelPublishingDebugMode;
                    _options.Options.UsePrintAreas = chkUsePrintAreas.Checked;
                    _options.RowsUntilPageBreak = (int)this.udRowsTillBreak.Value;
                    _options.ColumnsUntilPageBreak = (int)this.udColumnsTillBreak.Value;
                    // Warning limits are at least 200 rows and 20 columns, raised to the
                    // configured defaults when those are larger, e.g. a default of 500 rows makes
                    // 500 the limit.
                    int rowsMax = Math.Max(200, _defaultSettings.DefaultRowsUntilPageBreak);
                    int colsMax = Math.Max(20, _defaultSettings.DefaultColumnsUntilPageBreak);

                    // Above either limit the user is asked: Yes goes on, No returns to the dialog,
                    // and Cancel closes it through cmdCancel_Click with _options null.
                    if (this.udColumnsTillBreak.Value > colsMax || this.udRowsTillBreak.Value > rowsMax)
                    {
                        switch (MessageBox.Show(this, "Adjusting the Page Break above " + rowsMax + " rows or " + colsMax
                                + " columns has an impact on performance when users view the published document.\r\nThe smaller the page break the faster the document will display.\r\nDo you wish to continue with these values?",
                                ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question))
                        {
                            case DialogResult.Cancel:
                                cmdCancel_Click(null, null);
                                return;
                            case DialogResult.No:
                                tcStatic.SelectedIndex = 3;
                                return;
                        }
                    }
                }
                // Enabled prompt items are copied into the options; the end cell and value are
                // only copied for range prompts.
                if (chkLive.Checked)
                {
                    for (int i = 0; i < _promptItems.Count; i++)
                    {
                        if (!_promptItems[i].IsEnabled)
                            continue;

                        ExcelPublishingOptions.RangeToPromptImportItem item = new ExcelPublishingOptions.RangeToPromptImportItem();
                        item.CellFrom = _promptItems[i].CellReferenceFrom;
                        item.ValueFrom = _promptItems[i].CellValueFrom;
                        item.IsRange = _promptItems[i].IsRange;
                        if (item.IsRange)
                        {
                            item.CellTo = _promptItems[i].CellReferenceTo;
                            item.ValueTo = _promptItems[i].CellValueTo;
                        }
                        item.SheetName = _promptItems[i].SheetName;
                        item.Title = _promptItems[i].Title;
                        item.IsGlobal = _promptItems[i].IsGlobal;
                        _options.RangesToPrompts.Add(item);
                    }
                }

				// With nothing selected the user is sent back to the selection tab; Cancel in the
				// prompt clears _options and closes the form.
				if(totalSelected == 0)
				{
					if(MessageBox.Show(this, "Select at least 1 item to publish", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OKCancel,MessageBoxIcon.Warning).Equals(DialogResult.Cancel))
					{ 
						_options = null;
						this.Close();
						this.Dispose();
					}

					tcStatic.SelectedTab = tabSelection;
					return;
				}

				this.Close();
				this.Dispose();
			}
			catch(Exception ee)
			{
				MessageBox.Show(this, "Error Handling Ok Click.\r\n" + ee.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

		}

		/// <summary>
		/// Static-only option tabs can only be used while static publishing is checked.
		/// </summary>
		private void chkStatic_CheckedChanged(object sender, EventArgs e)
		{
			tabControlStaticOptions.Enabled = chkStatic.Checked;
		}
        #endregion

        /// <summary>
        /// Rebuilds the live-prompt tree from _promptItems, grouping items under one node per
        /// sheet; items whose sheet is not checked in tvSheets are switched off as a side effect
        /// and left out.
        /// </summary>
        private void DisplayLivePromptTree()
        {
            tvLiveOutput.Nodes.Clear();
            // With live publishing off the tree stays empty and the details panel is hidden.
            if (!chkLive.Checked)
            {
                gbRangeDetails.Visible = false;
                return;
            }
            bool sheetCheck = false;

            TreeNode node, sheetNode;
            for (int i = 0; i < _promptItems.Count; i++)
            {
                sheetCheck = false;
                // Sheets are matched by display name against the checked top-level nodes of
                // tvSheets.
                for (int j = 0; j < tvSheets.Nodes.Count; j++)
                {
                    if (tvSheets.Nodes[j].Text == _promptItems[i].SheetName && tvSheets.Nodes[j].Checked)
                    {
                        sheetCheck = true;
                        break;
                    }
                }
                if (!sheetCheck)
                {
                    // Unchecking a sheet permanently turns off its prompts; checking it again
                    // shows them but does not switch them back on.
                    _promptItems[i].IsEnabled = false;
                    continue;
                }
                node = new TreeNode();
                node.Text = _promptItems[i].Name;
                // The list index is the link back to the prompt item; sheet nodes keep a null Tag,
                // which the select handler uses to tell them apart.
                node.Tag = i;

                sheetNode = null;

                // Sheet nodes are created on first use and found again by name, so items of one
                // sheet share a parent in list order.
                for (int j = 0; j < tvLiveOutput.Nodes.Count; j++)
                {
                    if (_promptItems[i].SheetName == tvLiveOutput.Nodes[j].Text)
                    {
                        sheetNode = tvLiveOutput.Nodes[j];
                        break;
                    }
                }
                if (sheetNode == null)
                {
                    sheetNode = new TreeNode();
                    sheetNode.Text = _promptItems[i].SheetName;
                    tvLiveOutput.Nodes.Add(sheetNode);
                    sheetNode.Expand();
                }

                sheetNode.Nodes.Add(node);
            }
        }

        private void tvSheets_AfterCheck(object sender, TreeViewEventArgs e)
        {
            // Any check change in the sheet tree can add or remove prompts, so the live tree is
            // rebuilt from scratch.
            DisplayLivePromptTree();
        }

        private void chkLive_CheckedChanged(object sender, EventArgs e)
        {
            // The live tree and details panel can only be used while live publishing is checked.
            splitContainer1.Enabled = chkLive.Checked;

            DisplayLivePromptTree();
        }

        /// <summary>
        /// Shows the details of the selected prompt item, or hides the panel when a sheet node is
        /// selected.
        /// </summary>
        private void tvLiveOutput_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (e.Node.Tag == null)
            {
                // Resetting the index first stops the title and check-box handlers from writing
                // into the wrong item.
                _selectedPromptItemIndex = -1;
                gbRangeDetails.Visible = false;
                return;
            }
            gbRangeDetails.Visible = true;

            // The index is set before the controls are filled, so the CheckedChanged and
            // TextChanged events fired below write the item's own values back to it.
            _selectedPromptItemIndex = (int)e.Node.Tag;
            gbRangeDetails.Text = e.Node.Text + " Prompt Details";
            chkConvertToPrompt.Checked = _promptItems[_selectedPromptItemIndex].IsEnabled;
            txtPromptTitle.Text = _promptItems[_selectedPromptItemIndex].Title;
            // Range items show both ends and single items show one value, each as 'value' followed
            // by the cell reference in brackets.
            if (_promptItems[_selectedPromptItemIndex].IsRange)
            {
                gbPromptRange.Visible = true;
                gbPromptSingle.Visible = false;
                lblPromptRangeFrom.Text = "'" + _promptItems[_selectedPromptItemIndex].CellValueFrom + "' [" + _promptItems[_selectedPromptItemIndex].CellReferenceFrom + "]";
                lblPromptRangeTo.Text = "'" + _promptItems[_selectedPromptItemIndex].CellValueTo + "' [" + _promptItems[_selectedPromptItemIndex].CellReferenceTo + "]";
            }
            else
            {
                gbPromptRange.Visible = false;
                gbPromptSingle.Visible = true;
                lblPromptValue.Text = "'" + _promptItems[_selectedPromptItemIndex].CellValueFrom + "' [" + _promptItems[_selectedPromptItemIndex].CellReferenceFrom + "]";
            }
        }

        private void chkConvertToPrompt_CheckedChanged(object sender, EventArgs e)
        {
            if (_selectedPromptItemIndex == -1)
                return;
            // Switching the selected item on or off here decides whether cmdOK_Click validates and
            // exports it.
            _promptItems[_selectedPromptItemIndex].IsEnabled = chkConvertToPrompt.Checked;
        }

        private void txtPromptTitle_TextChanged(object sender, EventArgs e)
        {
            if (_selectedPromptItemIndex == -1)
                return;
            // Each keystroke updates the selected item's title; titles are only validated when OK
            // is clicked.
            _promptItems[_selectedPromptItemIndex].Title = txtPromptTitle.Text;
        }
    }
}
