/*
 * Wizard page that lists the connection's shared media in a checkbox tree and lets the user choose
 * which go into the content package. The constructor sets up the Name, Description and MediaType
 * columns, adds a toolbar to check or clear every row, and fills the list once through
 * FillGraphics and InsertGraphics, storing each medium as node user data. When the page is left,
 * Deactivate reads each row's checkbox and adds or removes the matching medium in the
 * WizardPagesData SharedMedia list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using Torvodex.Common.ObjectModel;
using Torvodex.Common.Tools;
using Torvodex.Common.Controls;

using AlnoLix.ObjectModel;

using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.Forms;

using Torvodex.ListControls;

namespace Torvodex.onVision.Forms.ContentPackageWizard
{
	/// <summary>
	///    Graphics page for the "Content Package" wizard
	/// </summary>
	internal class RepositoryGraphicsPage : UserControl, IWizardPage
	{
		private System.ComponentModel.IContainer components = null;
		private Label labelDescriptionMediaType;
		private Torvodex.ListControls.ListViewTree lvRepG;
		private Torvodex.ListControls.ListDocTree ldRepG;
		private Panel panelToolbar;
		
		/// <summary>
		/// Page Data
		/// </summary>
		private WizardPagesData _pageData;
		
		/// <summary>
		/// Connection to Source Data
		/// </summary>
		private IApplicationConnection _connection;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The container is released only on an explicit Dispose; the base call runs in both
			// cases.
			if (disposing && (components != null))
			{
				components.Dispose();
			}			
			base.Dispose( disposing );
		}


		#region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RepositoryGraphicsPage));
            this.labelDescriptionMediaType = new System.Windows.Forms.Label();
            this.lvRepG = new Torvodex.ListControls.ListViewTree();
            this.ldRepG = new Torvodex.ListControls.ListDocTree();
            this.panelToolbar = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // labelDescriptionMediaType
            // 
            resources.ApplyResources(this.labelDescriptionMediaType, "labelDescriptionMediaType");
            this.labelDescriptionMediaType.Name = "labelDescriptionMediaType";
            // 
            // lvRepG
            // 
            resources.ApplyResources(this.lvRepG, "lvRepG");
            this.lvRepG.Caption = false;
            this.lvRepG.FitLastColumn = true;
            this.lvRepG.Header = true;
            this.lvRepG.HelpIcons = false;
            this.lvRepG.Name = "lvRepG";
            this.lvRepG.SelectParentOnCollapse = false;
            // 
            // ldRepG
            // 
            this.ldRepG.AllowColumnEdit = true;
            this.ldRepG.AllowNodeDraggingOut = false;
            this.ldRepG.AllowSubControls = true;
            this.ldRepG.DataBufferSize = -1;
            this.ldRepG.NodeEditMode = Torvodex.ListControls.EditMode.Full;
            this.ldRepG.ShowChildrensOfInvisibleNode = false;
            this.ldRepG.SortingComparer = null;
            this.ldRepG.SortingMode = Torvodex.ListControls.SortMode.ModeInOrder;
            this.ldRepG.SortingOrder = Torvodex.ListControls.SortOrder.Ascend;
            // 
            // panelToolbar
            // 
            resources.ApplyResources(this.panelToolbar, "panelToolbar");
            this.panelToolbar.Name = "panelToolbar";
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelToolbar);
            this.Controls.Add(this.lvRepG);
            this.Controls.Add(this.labelDescriptionMediaType);
            this.Name = "RepositoryGraphicsPage";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
		#endregion

		/// <summary>
		///     Constructor
		/// </summary>
		internal RepositoryGraphicsPage(ref WizardPagesData pageData, IApplicationConnection sourceConnection)
		{
			// Must run first, because every control used below is created there.
			InitializeComponent();

			_pageData    = pageData;
			_connection  = sourceConnection;

			// Document columns use the Columns ids 1 to 3, and Name is the sort column.
			ldRepG.SortColumnID = ldRepG.AddDataColumn((int)Columns.Name);
            ldRepG.AddDataColumn((int)Columns.Description);
			ldRepG.AddDataColumn((int)Columns.MediaType);
			
			
			lvRepG.UsedDocument = (IListBaseDocument)ldRepG;

			// Column 0 is hidden; the visible columns added below use the same ids as the document
			// columns.
			lvRepG.Columns[0].Visible = false;
			
			// Only Name is editable and sortable; Description and MediaType are read-only, at
			// widths 100, 110 and 80.
			IColumnNode column1 = lvRepG.Columns.AddColumn((int)Columns.Name, 
				Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_RepositoryGraphics_Name, 100);
			column1.IsSortable   = true;
			column1.ReadOnly     = false;
			column1.IsSelectable = true;

			lvRepG.Columns.AddColumn((int)Columns.Description,
				Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_RepositoryGraphics_Description, 110).ReadOnly = true;

			lvRepG.Columns.AddColumn((int)Columns.MediaType,
				Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_RepositoryGraphics_ImageType, 80).ReadOnly = true;          

			ToolbarBuilder builder = new ToolbarBuilder();

			// ToolbarClick casts each clicked item's Tag to CommandIds, so the buttons added here
			// must be tagged with those ids.
			_toolbar = builder.CreateToolbar(this, ImageManager.Singleton.ImageList, new ToolStripItemClickedEventHandler(ToolbarClick));
			builder.AddButton(Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_SelectAll, CommandIds.SelectAll, (int)Images.ControlsSingleChoiceSelected, Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_SelectAll);
			builder.AddButton(Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_DeSelectAll, CommandIds.DeSelectAll, (int)Images.DialogCancel, Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_DeSelectAll);
			panelToolbar.Controls.Add(_toolbar);

			
			// The list is filled only here, because Activate is empty.
			FillGraphics();
		}

		private readonly ToolStrip _toolbar;

		/// <summary>
		/// Handle a mouse click on the toolbar.
		/// </summary>
		private void ToolbarClick(object sender, ToolStripItemClickedEventArgs e)
		{
			// Separators and untagged items are ignored; a Tag of any other type makes the cast
			// throw InvalidCastException.
			if ((e.ClickedItem is ToolStripSeparator) || (e.ClickedItem.Tag == null))
				return;

			OnToolbarCommand((CommandIds)e.ClickedItem.Tag);
		}

		private enum CommandIds
		{
			SelectAll,
			DeSelectAll
		}
		/// <summary>
		/// Called if a toolbar button was pressed.
		/// </summary>
		/// <param name="id">Id of the command.</param>
		private void OnToolbarCommand(CommandIds id)
		{
			// Any id outside the two cases does nothing.
			switch (id)
			{
				case CommandIds.SelectAll:
					SelectAll();
					break;

				case CommandIds.DeSelectAll:
					DeSelectAll();
					break;
			}
		}

		private void SelectAll()
		{
			// Nothing happens while the document has no root; rows without columns are skipped,
			// and column 1 is the Name cell holding the checkbox.
			if (ldRepG.RootNode != null)
				foreach (ITreeNodeExt2 node in ldRepG.RootNode.GetChilds(false))
				{
						if (node.ColumnCount > 0) 
						{
							node.SetCheckBoxCheck(1, true);

						}
				}
		}

		private void DeSelectAll()
		{
			if (ldRepG.RootNode != null)
				foreach (ITreeNodeExt2 node in ldRepG.RootNode.GetChilds(false))
				{
					if (node.ColumnCount > 0) 
					{
						node.SetCheckBoxCheck(1, false);

					}
				}
		}

		/// <summary>
		/// Insert an graphic into list
		/// </summary>
		private void InsertGraphics(ISharedMedium medium)
		{
			// Null media are skipped and never become rows.
			if (medium == null) return;
				   
			// Cell kinds and texts follow the column order Name, Description, MediaType, with the
			// Name cell as the checkbox cell.
			ColumnType[] types = new ColumnType[]{ColumnType.CheckBox, ColumnType.Text, ColumnType.Text};
			String[] righNames = new String[]{String.Empty,
												String.Empty,
												String.Empty};

			//Set Name
			righNames[0] =  Path.GetFileNameWithoutExtension(medium.FileName);
			//Set Description
			if (medium.Description != null)
				righNames[1] = medium.Description;
			else righNames[1] = String.Empty;
			//Set medium type
			String textExtension = Path.GetExtension(medium.FileName);
			// For "logo.png", ".png" becomes "PNG"; a file name without an extension leaves an
			// empty string for the type label.
			if (textExtension != null && textExtension.Length > 0)
				textExtension = textExtension.Remove(0, 1).ToUpper();
			// Each label is a resource format string filled with the extension, except Unknown; a
			// type with no case leaves the cell empty.
			switch (medium.Type)
			{
				case SharedMediumType.Animation:
					righNames[2] = String.Format(Torvodex.onVision.Forms.Resources.Strings.ContentPackage_MediumT_Animation, textExtension);
					break;
				case SharedMediumType.Icon:
					righNames[2] = String.Format(Torvodex.onVision.Forms.Resources.Strings.ContentPackage_MediumT_Icon, textExtension);
					break;
				case SharedMediumType.Movie:
					righNames[2] = String.Format(Torvodex.onVision.Forms.Resources.Strings.ContentPackage_MediumT_Movie, textExtension);
					break;
				case SharedMediumType.Picture:
					righNames[2] = String.Format(Torvodex.onVision.Forms.Resources.Strings.ContentPackage_MediumT_Picture, textExtension);
					break;
				case SharedMediumType.Sound:
					righNames[2] = String.Format(Torvodex.onVision.Forms.Resources.Strings.ContentPackage_MediumT_Sound, textExtension);
					break;
				case SharedMediumType.Unknown:
					righNames[2] = Torvodex.onVision.Forms.Resources.Strings.ContentPackage_MediumT_Unknown;
					break;
			}

			((ITreeNodeExt2)ldRepG.RootNode).AddChild(String.Empty, righNames, types, false, 0, medium);
		}
											
		/// <summary>
		/// Fill list with all graphics
		/// </summary>
		private void FillGraphics()
		{
			// Emptying the document first keeps a repeated call from duplicating rows; Update
			// stays off while rows are inserted and is switched back on after the loop.
			ldRepG.RemoveAll();
			ldRepG.Update = false;
			
			foreach (ISharedMedium medium in _connection.CommonSubSystem.SharedMedia)
			{
				InsertGraphics(medium);
			}
			
			ldRepG.Update = true;
		}


		#region IWizardPage Members
		/// <summary>
		/// Activate page
		/// </summary>
		public void Activate(bool firstTime, object previousPageData)
		{

		}

		/// <summary>
		/// Caption
		/// </summary>
		public string Caption
		{
			get { return Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_Caption; }
		}
		/// <summary>
		/// Deactivate Page, if it is possible
		/// </summary>
		public bool Deactivate(bool advancing, out object nextPageData)
		{
			nextPageData = null;
			
			// ErrorText returns String.Empty, so this check never stops the page from being left.
			if (((IWizardPage)this).ErrorText != String.Empty) return false;
			
			// The list is created on first use and then kept, so earlier choices survive later
			// visits.
			if (_pageData.SharedMedia == null) _pageData.SharedMedia = new List<ISharedMedium>();
				
			bool isSelected;

			
			// Each row is matched to its medium through UserData; rows without columns count as
			// unchecked, and rows without a medium change nothing.
			foreach (ITreeNodeExt2 node in ldRepG.RootNode.GetChilds(false))
			{
			   isSelected = false;
			   if (node.ColumnCount > 0) 
					isSelected = node.IsCheckBoxChecked(1);
				   
			   Torvodex.Common.ObjectModel.ISharedMedium sm = node.UserData as Torvodex.Common.ObjectModel.ISharedMedium;

			   if (isSelected) {
					if (sm != null) {
						// Adds only when no entry has the same ID, so leaving the page twice adds
						// no duplicates.
						if (_pageData.SharedMedia.Where(o => o.ID == sm.ID).FirstOrDefault() == null)
							_pageData.SharedMedia.Add(sm);
					}
			   }
			   else {
					if (sm != null) {
						// Presence is tested by ID, while Remove uses the list's own equality on
						// sm.
						if (_pageData.SharedMedia.Where(o => o.ID == sm.ID).FirstOrDefault() != null)
							_pageData.SharedMedia.Remove(sm);
					}
			   }
			}
			

			// Leaving is allowed in either direction.
			return true;			
		}

		/// <summary>
		/// Description
		/// </summary>
		public string Description
		{
			get { return Torvodex.onVision.Forms.Resources.Strings.ContentPackageWizard_RepositoryGraphics_DescTitle; }
		}

		/// <summary>
		/// Indicated if there's an error, to display in error box or not
		/// </summary>
		/// <returns>True if there is an error to display</returns>
		public bool ErrorInBox
		{
			get { return false; }
		}

		/// <summary>
		/// Error. If not empty the error text is displayed to the user
		/// </summary>
		public string ErrorText
		{
			get { return String.Empty; }
		}
		/// <summary>
		/// Do something for each treenode
		/// </summary>
		public void ForEachAction(object parameter, bool isActive)
		{

		}

		/// <summary>
		/// Next page index. Return -1 if there is none
		/// </summary>
		public int NextPage
		{
			get { return -1; }
		}
		/// <summary>
		/// Help
		/// </summary>
		public void OnHelp()
		{
			// Opens this page's help topic through the connection's parent application.
			_connection.Parent.ApplicationHelp.Open(HelpIDs.WCODMSWWdContentPackageRepositoryGraphics);			
		}

		/// <summary>
		/// Previous page index. Return -1 if there is none
		/// </summary>
		public int PreviousPage
		{
			get { return -1; }
		}

		/// <summary>
		/// The Finish button should be displayed, can only be true, in the last page of the wizard
		/// </summary>
		public bool ShowFinishButton
		{
			get { return false; }
		}

		/// <summary>
		/// View the Help button in the wizard
		/// </summary>
		public bool ShowHelpButton
		{
			get { return true; }
		}
		#endregion
		/// <summary>
		/// Ids start at 1 because column 0 is the hidden column; Name's id 1 is also the checkbox
		/// index used by SelectAll, DeSelectAll and Deactivate.
		/// </summary>
		private enum Columns
		{
			Name = 1,
			Description = 2,
			MediaType = 3
		}
	}
}
