using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Executive.Publishing;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Executive.Forms
{
	/// <summary>
	/// Choose Publishing Options
	/// </summary>
	public partial class frmPublishOptions : Form
	{
		TreeNode _root;
		bool _ignoreEvents;
		private PublishingOptions _options;
		private ReportDeskExecutiveDocument doc = null;
        private ReportDeskDefaultSettings _defaultSettings;
        private int _lastUsedRows;
        private int _lastUsedCols;

        public frmPublishOptions(PublishingOptions options, ReportDeskDefaultSettings defaultSettings, ReportDeskNode node, ReportDeskExecutiveDocument doc)
		{
			InitializeComponent();

			//save a reference to the publishing options
			//so that we don't have to cache each change
			_options = options;
            _defaultSettings = defaultSettings;
            // Taken before any edit, because the ValueChanged handlers write straight into
            // _options. The OK warning threshold therefore uses the values the dialog opened with.
            _lastUsedCols = options.ColumnsUntilPageBreak;
            _lastUsedRows = options.RowsUntilPageBreak;

			this.doc = doc;
			this.doc.FireRequestEngineFormTranslation(this);

            this.Text = this.doc.TranslateValue(new TranslationRequest("@VISION_EXEC_WK"), "Vision Executive Workbook") + " - " + this.doc.TranslateValue(new TranslationRequest("@PUBLISH_OPTS"), "Publish Options");

            // Suppresses the ValueChanged handlers while the controls are filled from _options.
            // The designer limits columns to 5–256 and rows to 10–10000.
            _ignoreEvents = true;

            this.udColumnsTillBreak.Value = Math.Min(udColumnsTillBreak.Maximum, Math.Max(udColumnsTillBreak.Minimum, _options.ColumnsUntilPageBreak));
            this.udRowsTillBreak.Value = Math.Min(udRowsTillBreak.Maximum, Math.Max(udRowsTillBreak.Minimum, _options.RowsUntilPageBreak));

			_ignoreEvents = false;

			//set root node and populate menu
			_root = new TreeNode();
			_root.Text = node.Title;
			_root.ImageKey = "Workbook";
			_root.SelectedImageKey = "Workbook";
			_root.StateImageKey = "Workbook";
			_root.Checked = true;
			tvSelection.Nodes.Add(_root);
			// Loaded before BeforeCheck is attached, so the Checked values set while loading are
			// neither vetoed nor made to change the global checkboxes.
			_ignoreEvents = true;
			LoadSelectionTree();
			_ignoreEvents = false;
			_root.Expand();

			//intercept the BeforeCheck so that we can decide whether
			//a node may be checked
			tvSelection.BeforeCheck += new TreeViewCancelEventHandler(tvSelection_BeforeCheck);

			//show expand/collapse etc... options
			_ignoreEvents = true;
			chkAllowExpandCollapse.Checked = _options.AllowExpandCollapse;
			if (chkPublishEveryNamedRange.CheckState != CheckState.Indeterminate)
				chkPublishEveryNamedRange.Checked = _options.PublishEveryNamedRange;
			if (chkPublishEveryThing.CheckState != CheckState.Indeterminate)
				chkPublishEveryThing.Checked = _options.PublishEverySheet;
			_ignoreEvents = false;
			chkPublishFooters.Checked = _options.PublishFooters;
			chkPublishHeaders.Checked = _options.PublishHeaders;
			chkShowColumnHeaders.Checked = _options.ShowColumnHeaders;
			chkShowRowHeaders.Checked = _options.ShowRowHeaders;
            chkEnableDrillThrough.Checked = _options.EnableDrillThrough;

			//show output options
            if (_options.ColumnsUntilPageBreak < udColumnsTillBreak.Minimum || _options.ColumnsUntilPageBreak > udColumnsTillBreak.Maximum)
            {
                this.udColumnsTillBreak.Value = Math.Min(udColumnsTillBreak.Maximum, Math.Max(udColumnsTillBreak.Minimum, _options.ColumnsUntilPageBreak));
            }
            else
            {
                this.udColumnsTillBreak.Value = _options.ColumnsUntilPageBreak;
            }

            if (_options.RowsUntilPageBreak < udRowsTillBreak.Minimum || _options.RowsUntilPageBreak > udRowsTillBreak.Maximum)
            {
                this.udRowsTillBreak.Value = Math.Min(udRowsTillBreak.Maximum, Math.Max(udRowsTillBreak.Minimum, _options.RowsUntilPageBreak));
            }
            else
            {
                this.udRowsTillBreak.Value = _options.RowsUntilPageBreak;
            }
	
		}

		/// <summary>
		/// Before a node is checked, determine whether to allow it or not
		/// </summary>
		private void tvSelection_BeforeCheck(object sender, TreeViewCancelEventArgs e)
		{
			//if the events aren't intended to run, don't let them...
			if (_ignoreEvents == true)
			{
				return;
			}

			//we are going to check something on the tree
			//whereby the global options will not be applicable
			//hence they will have a 3rd state... the indeterminate state
			if (e.Node.ImageKey == "NamedRange")
			{
				// Set with events suppressed, so the global box's CheckedChanged does not re-check
				// the whole tree. This runs before the root test below, so clicking the root also
				// marks a box indeterminate.
				_ignoreEvents = true;
				chkPublishEveryNamedRange.CheckState = CheckState.Indeterminate;
				_ignoreEvents = false;
			}
			else
			{
				_ignoreEvents = true;
				chkPublishEveryThing.CheckState = CheckState.Indeterminate;
				_ignoreEvents = false;
			}

			//user can't uncheck the root node
			if (e.Node == _root)
			{
				e.Cancel = true;
				return;
			}

			//if the user has turned off an entire workbook archive then all sub-pages
			//should be changed too...
			if (e.Node.Tag.GetType() == typeof(PublishedArchive))
			{
				_ignoreEvents = true;
				// e.Node.Checked still holds the old value, so its negation is the archive's new
				// state. Only colours change; the children's check marks are kept.
				SetNodesEnabled(e.Node, !e.Node.Checked);
				_ignoreEvents = false;
				return;
			}

			//cancel the check if node is disabled...
			if (e.Node.ForeColor == SystemColors.InactiveCaptionText)
			{
				// A node counts as disabled only by this colour. Nodes start with no ForeColor
				// set, so children of an archive loaded unchecked stay toggleable until the
				// archive is toggled.
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Set the ForeColor of each node to look enabled or disabled
		/// </summary>
		private void SetNodesEnabled(TreeNode node, bool enabled)
		{
			// Colours this node as well as all its descendants.
			if (enabled)
			{
				node.ForeColor = SystemColors.WindowText;
			}
			else
			{
				node.ForeColor = SystemColors.InactiveCaptionText;
			}

			for (int child = 0; child < node.Nodes.Count; child++)
			{
				SetNodesEnabled(node.Nodes[child], enabled);
			}
		}

		/// <summary>
		/// Publishes every sheet if value is true
		/// </summary>
		private void chkPublishEveryThing_CheckedChanged(object sender, EventArgs e)
		{
			if (_ignoreEvents == true)
			{
				return;
			}
			// Only a full Checked state counts as every sheet. Indeterminate stores false.
			_options.PublishEverySheet = chkPublishEveryThing.CheckState == CheckState.Checked;
			_ignoreEvents = true;
			CheckEverySheet(_root, chkPublishEveryThing.Checked);
			// CheckEverySheet also changes the root, and the root must always stay checked.
			_root.Checked = true;
			_ignoreEvents = false;
		}

		/// <summary>
		/// Publishes every named range if true
		/// </summary>
		private void chkPublishEveryNamedRange_CheckedChanged(object sender, EventArgs e)
		{
			if (_ignoreEvents == true)
			{
				return;
			}
			_options.PublishEveryNamedRange = chkPublishEveryNamedRange.CheckState == CheckState.Checked;
			
			_ignoreEvents = true;
			CheckEveryNamedRange(_root, chkPublishEveryNamedRange.Checked);
			_root.Checked = true;
			_ignoreEvents = false;
		}

		/// <summary>
		/// Sets every node except named ranges, including the root and archives, but still descends
		/// into a named range's children.
		/// </summary>
		private void CheckEverySheet(TreeNode node, bool isChecked)
		{
			//check children
			if (node.ImageKey != "NamedRange")
			{
				node.Checked = isChecked;
			}
			for (int child = 0; child < node.Nodes.Count; child++)
			{
				CheckEverySheet(node.Nodes[child], isChecked);
			}
		}

		private void CheckEveryNamedRange(TreeNode node, bool isChecked)
		{
			if (node.ImageKey == "NamedRange")
			{
				node.Checked = isChecked;
			}
			//check children
			for (int child = 0; child < node.Nodes.Count; child++)
			{
				CheckEveryNamedRange(node.Nodes[child], isChecked);
			}
		}

		/// <summary>
		/// Populates the node with children from the archive
		/// </summary>
		private void AppendChildren(TreeNode parent, PublishedArchive archive)
		{
			for (int sheet = 0; sheet < archive.Count; sheet++)
			{
				AppendChildren(parent, archive[sheet]);
			}
		}

		/// <summary>
		/// Populates the node with children from the sheet
		/// </summary>
		private void AppendChildren(TreeNode parent, PublishedSheet sheet)
		{
			TreeNode node = new TreeNode();
			node.Text = sheet.Description;
			if (sheet.IsNamedRange)
			{
				node.ImageKey = "NamedRange";
			}
			else
			{
				switch (sheet.SheetCategory)
				{
					case VisionExecutiveSheetCategory.BreakoutHeader:
						node.ImageKey = "BreakoutHeader";
						break;
					case VisionExecutiveSheetCategory.BreakoutSheet:
						node.ImageKey = "Breakout";
						break;
					case VisionExecutiveSheetCategory.Cube:
						node.ImageKey = "Cube";
						break;
					case VisionExecutiveSheetCategory.Drilldown:
						node.ImageKey = "Drilldown";
						break;
					case VisionExecutiveSheetCategory.Expand:
						node.ImageKey = "Expand";
						break;
					case VisionExecutiveSheetCategory.Filter:
						node.ImageKey = "Filter";
						break;
					case VisionExecutiveSheetCategory.PrimarySheet:
						node.ImageKey = "Primary";
						break;
					case VisionExecutiveSheetCategory.Transactions:
						node.ImageKey = "Transactions";
						break;
				}
			}
			node.SelectedImageKey = node.ImageKey;
			node.StateImageKey = node.ImageKey;
			node.Tag = sheet;
			// Any unpublished item leaves the matching global checkbox indeterminate instead of
			// claiming every item.
			node.Checked = sheet.Published;
			if (!node.Checked)
			{
				if (sheet.IsNamedRange)
				{
					chkPublishEveryNamedRange.CheckState = CheckState.Indeterminate;
				}
				else
				{
					chkPublishEveryThing.CheckState = CheckState.Indeterminate;
				}
			}
			parent.Nodes.Add(node);
			for (int sheetNo = 0; sheetNo < sheet.Count; sheetNo++)
			{
				AppendChildren(node, sheet[sheetNo]);
			}
		}

		/// <summary>
		/// Converts the selection object into a TreeView node structure
		/// </summary>
		private void LoadSelectionTree()
		{
			TreeNode node = null;
			for (int archive = 0; archive < _options.Count; archive++)
			{
				node = new TreeNode();
				node.Text = _options[archive].Description;
				node.ImageKey = "Archive";
				node.SelectedImageKey = node.ImageKey;
				node.StateImageKey = node.ImageKey;
				// An archive is checked only if the last OK pass found something published under
				// it.
				node.Checked = _options[archive].PlaceHolder;
				node.Tag = _options[archive];
				AppendChildren(node, _options[archive]);
				_root.Nodes.Add(node);
			}
		}

		private void cmdCancel_Click(object sender, EventArgs e)
		{
			// Option changes were already written into _options as they happened; cancelling does
			// not restore them.
			this.DialogResult = DialogResult.Cancel;
			this.Close();
			this.Dispose();
		}

		private void chkShowRowHeaders_CheckedChanged(object sender, EventArgs e)
		{
			_options.ShowRowHeaders = chkShowRowHeaders.Checked;
		}

		private void chkShowColumnHeaders_CheckedChanged(object sender, EventArgs e)
		{
			_options.ShowColumnHeaders = chkShowColumnHeaders.Checked;
		}

		private void chkPublishHeaders_CheckedChanged(object sender, EventArgs e)
		{
			_options.PublishHeaders = chkPublishHeaders.Checked;
		}

		private void chkPublishFooters_CheckedChanged(object sender, EventArgs e)
		{
			_options.PublishFooters = chkPublishFooters.Checked;
		}

		private void chkAllowExpandCollapse_CheckedChanged(object sender, EventArgs e)
		{
			_options.AllowExpandCollapse = chkAllowExpandCollapse.Checked;
		}

		private void cmdOK_Click(object sender, EventArgs e)
		{
			_options.PublishLive = false;
			_options.PublishStatic = true;

			int tempColCount = 0;
			int tempArchivesCount = 0;
			int totalCount = 0;

			//process all items for publishing first
			int archive, sheet;
			// Sheets under an unchecked archive keep their previous Published flags; only the
			// archive is marked.
			for (archive = 0; archive < _root.Nodes.Count; archive++)
			{
				if (_root.Nodes[archive].Checked == true)
				{
					tempColCount = 0;

					//indicate that the archive is worthwhile
					((PublishedArchive)this._root.Nodes[archive].Tag).PlaceHolder = true;

					//check each sheet that belongs to the archive
					for (sheet = 0; sheet < _root.Nodes[archive].Nodes.Count; sheet++)
					{
						tempColCount += CheckNodes(_root.Nodes[archive].Nodes[sheet]);
					}

					//if nothing is selected then indicate that the archive is worthless
					if (tempColCount == 0)
					{
						((PublishedArchive)this._root.Nodes[archive].Tag).PlaceHolder = false;
					}
					else
					{
						//otherwise increment the archive count
						tempArchivesCount++;
					}

					//increment the total count
					totalCount += tempColCount;
				}
				else
				{
					//indicate that the archive is worthless
					((PublishedArchive)this._root.Nodes[archive].Tag).PlaceHolder = false;
				}
			}

			//if there is nothing to publish it is a worthless exercise...
			if (totalCount == 0)
			{
				// Nothing is selected, so the dialog stays open and the counts are not stored.
				MessageBox.Show(this, doc.TranslateValue(new TranslationRequest("@ERR_NO_OUTPUT"), "You must specify at least one item for output."),
					ReportDeskCommon.ReportDeskTitle,
					MessageBoxButtons.OK,
					MessageBoxIcon.Warning);
			}
			else
			{
                // The warning threshold is the largest of 20, the value when the dialog opened,
                // and the default. For example, opened at 30 with a default of 10 gives 30, so 40
                // warns and 30 does not. The row threshold works the same way with a floor of 200.
                int maxNumberOfColumns = Math.Max(20, Math.Max(_lastUsedCols, _defaultSettings.DefaultColumnsUntilPageBreak));
                int maxNumberOfRows = Math.Max(200, Math.Max(_lastUsedRows, _defaultSettings.DefaultRowsUntilPageBreak));

				if (udColumnsTillBreak.Value > maxNumberOfColumns || udRowsTillBreak.Value > maxNumberOfRows)
				{
                    DialogResult res;
                    res = MessageBox.Show(this, "Adjusting the Page Break above " + maxNumberOfRows.ToString() + 
                        " rows or " + maxNumberOfColumns.ToString() +
						" columns has an impact on performance when users view the published document." +
						"\r\nThe smaller the page break the faster the document will display." +
						"\r\nDo you wish to continue with these values?",
						ReportDeskCommon.ReportDeskTitle,
						MessageBoxButtons.YesNoCancel,
						MessageBoxIcon.Question);

					switch (res)
					{
						case DialogResult.No:
							// Index 2 is the Paging tab. The dialog stays open, and the next OK
							// runs the whole pass again.
							tcStatic.SelectedIndex = 2;		//Show the Output Limits Tab
							return;
						case DialogResult.Cancel:
							// The loop above has already written the Published and PlaceHolder
							// flags. Leaving here keeps those changes, but TotalCount and
							// ArchiveCount are not written.
							cmdCancel_Click(null, null);		//Pretend the Cancel button was clicked
							return;
					}
				}

				//total count has to be updated after the calculations have been made
				_options.TotalCount = totalCount;

				//store the archive count
				_options.ArchiveCount = tempArchivesCount;

				this.DialogResult = DialogResult.OK;
				this.Close();
				this.Dispose();
			}
		}

		/// <summary>
		/// Check every sheet to see if it is selected, and publish it if it is
		/// </summary>
		private int CheckNodes(TreeNode node)
		{
			// Counts every checked node in this subtree, named ranges included. Unchecked nodes
			// are still searched.
			int totalItemCount = 0;

			if (node.Checked == true)
			{
				((PublishedSheet)node.Tag).Published = true;
				((PublishedSheet)node.Tag).PlaceHolder = true;
				TreeNode nodeParent = node.Parent;
				// Walks up and marks each ancestor sheet as a PlaceHolder, so an unchecked sheet
				// still holds a published descendant. For example, with archive > A (unchecked) >
				// B (checked), A is first reset to false, then B's walk sets it back to true. The
				// walk stops at the archive or at an ancestor that is already marked.
				while ((nodeParent.Tag.GetType() != typeof(PublishedArchive) &&
					((PublishedSheet)nodeParent.Tag).PlaceHolder == false))
				{
					((PublishedSheet)nodeParent.Tag).PlaceHolder = true;
					nodeParent = nodeParent.Parent;
				}

				//increment the count of selected items
				totalItemCount++;
			}
			else
			{
				((PublishedSheet)node.Tag).Published = false;
				((PublishedSheet)node.Tag).PlaceHolder = false;
			}

			//see if any children are published
			for (int child = 0; child < node.Nodes.Count; child++)
			{
				totalItemCount += CheckNodes(node.Nodes[child]);
			}

			return totalItemCount;
		}

		/// <summary>
		/// Cache the Rows Until Page Break
		/// </summary>
		private void udRowsTillBreak_ValueChanged(object sender, EventArgs e)
		{
			//if the events aren't intended to run, don't let them...
			if (_ignoreEvents == true)
			{
				return;
			}

            _options.RowsUntilPageBreak = (int)this.udRowsTillBreak.Value;
		}

		/// <summary>
		/// Cache the Columns Until Page Break
		/// </summary>
		private void udColumnsTillBreak_ValueChanged(object sender, EventArgs e)
		{
			//if the events aren't intended to run, don't let them...
			if (_ignoreEvents == true)
			{
				return;
			}

            _options.ColumnsUntilPageBreak = (int)this.udColumnsTillBreak.Value;
		}

		/// <summary>
		/// Enable / Disable drill-through functionality. This means storing the necessary data in the document
		/// for retrieval at any time later.
		/// </summary>
		private void chkEnableDrillThrough_CheckedChanged(object sender, EventArgs e)
		{
			_options.EnableDrillThrough = chkEnableDrillThrough.Checked;
		}
	}
}
