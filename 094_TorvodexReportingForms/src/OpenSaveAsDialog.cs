/*
 * Drives the open/save-as report dialog: it lists catalog folders, file-system directories, drives
 * and network shares in one list view and keeps the toolbar, history and name box in step with
 * them. Navigation reaches FillReportView with a location object, and the overload chosen by
 * runtime type adds rows through AddFolderItem and AddReportItem. Each row's Tag keeps the source
 * object (IFolder, IReport, DirectoryInfo, FileInfo, ShortcutInfo or SharedComputerInfo), which
 * FillReportNames and the back menu read later. GetMainFolders must run before LoadLocalizedNames
 * and UpdateFormToLastLocation, because both read the global, local, templates and documents
 * fields it sets.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using Microsoft.Win32;

using Torvodex.Common.Controls;
using AlnoLix.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.OlapObjectModel;
using Torvodex.Reporting.Forms.Resources;

namespace Torvodex.Reporting.Forms
{
	public partial class OpenSaveAsDialog : Form
	{

		#region Constructor and Initialization

		/// <summary>
		/// load localized names of default folders as global, local...
		/// </summary>
		private void LoadLocalizedNames()
		{
			// A folder's own LocalizedName wins; the resource string is used only when the folder
			// itself is null. If the folder exists but its name is empty, the property keeps
			// whatever value it already had.
			if(this.globalFolder != null)
			{
				if(!string.IsNullOrEmpty(this.globalFolder.LocalizedName))
				{
					this.GlobalFolderLocalizedName = this.globalFolder.LocalizedName;
				}
			}
			else if(!string.IsNullOrEmpty(Strings.UIOpenSave_FolderType_GlobalF))
			{
				this.GlobalFolderLocalizedName = Strings.UIOpenSave_FolderType_GlobalF;
			}

			if(this.localFolder != null)
			{
				if(!string.IsNullOrEmpty(this.localFolder.LocalizedName))
				{
					this.LocalFolderLocalizedName = this.localFolder.LocalizedName;
				}
			}
			else if(!string.IsNullOrEmpty(Strings.UIOpenSave_FolderType_LocalF))
			{
				this.LocalFolderLocalizedName = Strings.UIOpenSave_FolderType_LocalF;
			}

			if(this.templatesFolder != null)
			{
				if(!string.IsNullOrEmpty(this.templatesFolder.LocalizedName))
				{
					this.TemplateFolderLocalizedName = this.templatesFolder.LocalizedName;
				}
			}
			else if(!string.IsNullOrEmpty(Strings.UIOpenSave_FolderType_TemplatesF))
			{
				this.TemplateFolderLocalizedName = Strings.UIOpenSave_FolderType_TemplatesF;
			}

			this.btnGlobal.Text = this.GlobalFolderLocalizedName;
			this.btnLocal.Text = this.LocalFolderLocalizedName;
			this.btnTemplates.Text = this.TemplateFolderLocalizedName;

			// The context menu items copy their captions from the matching view drop-down buttons,
			// so both menus show the same localized text.
			this.cmiSmallIcons.Text = this.ddbtnViewSmallIcons.Text;
			this.cmiLargeIcons.Text = this.ddbtnViewLargeIcons.Text;
			this.cmiTile.Text = this.ddbtnViewTile.Text;
			this.cmiList.Text = this.ddbtnViewList.Text;
			this.cmiDetails.Text = this.ddbtnViewDetails.Text;
		}

		/// <summary>
		/// enable/disable toolbar buttons
		/// </summary>
		private void UpdateButtonStates()
		{
			// Buttons are first reset to their disabled defaults, and the steps below enable only
			// what the current location allows, so every call starts from the same baseline.
			DisableAppropriateButtons();

			//enable the back button
			this.ddbtnBack.Enabled = (this.previousFolders.Count > 0);
			cmiBack.Enabled = (this.previousFolders.Count > 0);

			//enable-disable the custom report at startup checkbox
			if(reportType == ReportType.FormulaReport)
			{
				checkDefault.Enabled = true;
			}
			// For ad hoc reports the startup checkbox is usable only while a file-system directory
			// is selected, not a catalog folder.
			if(reportType == ReportType.AdHocReport)
			{
				checkDefault.Enabled = (this.SelectedDirectory == null)?
						false : true;
			}

			// Neither a catalog folder nor a directory is selected, as on My Computer, My Network
			// or a network computer. Only a shared network computer gets Level Up here, and the
			// folder and open/save buttons stay disabled.
			if(SelectedFolder == null && SelectedDirectory == null)
			{
				if(selectedFolder is SharedNetwork.SharedComputerInfo)
				{
					this.btnLevelUp.Enabled = true;
				}
				return;
			}
			this.btnNewFolder.Enabled = true;
			this.cmiNewFolder.Enabled = true;
			this.btnOpenSave.Enabled = true;
			if(SelectedFolder != null)
			{
				// The global, local and templates roots are top levels of the catalog, so Level Up
				// stays disabled on them.
				if(SelectedFolder != this.globalFolder &&
						SelectedFolder != this.localFolder &&
						SelectedFolder != this.templatesFolder)
				{
					this.btnLevelUp.Enabled = true;
				}
				// Saving into a Templates folder is blocked for template, formula, visualization
				// and interactive reports, so for those types the save button is disabled again
				// after being enabled above.
				if(IsSavingDialog)
				{
					if(SelectedFolder.FolderType == FolderTypeEnum.Templates)
					{
						if(this.reportType == ReportType.Template ||
								this.reportType == ReportType.FormulaReport ||
								this.reportType == ReportType.Visualization ||
								this.reportType == ReportType.Interactive)
						{
							btnOpenSave.Enabled = false;
						}
					}
				}
			}
			if(SelectedDirectory != null)
			{
				if(SelectedDirectory.Exists)
				{
					this.btnLevelUp.Enabled = true;
				}
			}
			if(SelectedItem != null)
			{
				// Delete is offered only while the list view has focus, so a selection left over
				// while typing in the name box cannot be deleted by mistake.
				btnDelete.Enabled = lvReports.Focused;
				cmiDelete.Enabled = lvReports.Focused;
			}
		}

		/// <summary>
		/// check for "valid" input text for report name
		/// </summary>
		/// <returns></returns>
		private bool CheckSaveErrorProvider()
		{
			bool bReturn = true;
			// Any previous error is cleared first, so a name that now passes shows no stale error
			// icon.
			epReport.SetError(cbName, "");
			if(cbName.Text.Equals(string.Empty))
			{ epReport.SetError(cbName, Strings.Msg_NoReportSelected); bReturn = false; }
			else
			{
				// Check if user name has permission to create reports in selected folder
				Torvodex.Reporting.ObjectModel.IFolder folder = this.SelectedFolder;
				if (folder != null)
				{
					// A permission failure is reported through a warning message box rather than
					// the error provider, and returns at once without running the name checks.
					if (!folder.Reports.Permission.HasFlag(ObjectPermissionEnum.Create))
					{
						appContext.Messages.Warning(Strings.Msg_NoAddReportPermission, folder.LocalizedName);
						return false;
					}
				}

				if(_checkSpecialCharacters == true)
				{
					try
					{
						//Path.GetExtension doesn't manage String with noVisibleChar into it.
						Path.GetFileNameWithoutExtension(cbName.Text);

						// ValidateName returns a cleaned form of the name. If it differs from what
						// was typed, the name held characters that are not allowed, e.g. a name
						// containing a character that ValidateName removes.
						if (!CompareStrings(cbName.Text, ValidateName(cbName.Text), false))
						{
							epReport.SetError(cbName, Strings.UIOpenSave_MSG_INVALID_NAME);
							bReturn = false;
						}
					}
					catch (Exception ex)
					{
						// Path.GetFileNameWithoutExtension above is called only for its exception:
						// a name with characters it rejects throws, and that is shown as an error
						// and treated as invalid.
						appContext.Messages.Error(ex);
						return false;
					}
				}
			}
			return bReturn;
		}

		/// <summary>
		/// check for "valid" input text for open report name
		/// </summary>
		/// <returns></returns>
		private bool CheckOpenErrorProvider(bool bFound)
		{
			// Returns true only when a matching report was found. Otherwise the error provider
			// shows the select-report message on the name box.
			string strError = string.Empty;
			if(!bFound)
			{ strError = Strings.Msg_SelectReport; }
			epOpen.SetError(cbName, strError);
			return strError.Equals(string.Empty);
		}		

		/// <summary>
		/// Find the folder object
		/// </summary>
		/// <param name="parentFolder"></param>
		/// <param name="folderGuid"></param>
		/// <returns></returns>
		private Torvodex.Reporting.ObjectModel.IFolder FindFolder(
			Torvodex.Reporting.ObjectModel.IFolder parentFolder,
			Guid folderGuid)
		{

			Torvodex.Reporting.ObjectModel.IFolder foundFolder = null;
			// Depth-first search of the subtree: each child is tested, then its own subfolders are
			// searched before the next sibling. The first match in that order is returned, or null
			// when no folder in the subtree has the ID.
			foreach (Torvodex.Reporting.ObjectModel.IFolder fldr in parentFolder.Folders)
			{
				if(fldr != null)
				{
					if(fldr.ID.Equals(folderGuid))
					{
						foundFolder = fldr;
						break;
					}
				}
				foundFolder = FindFolder(fldr, folderGuid);
				if(foundFolder != null) break;
			}
			return foundFolder;
		}

		/// <summary>
		/// Updates the main window to show the last location and particular folder
		/// that the user had explored
		/// </summary>
		private void UpdateFormToLastLocation(IReport report)
		{
			// A report with a known location takes priority: if its folder can be selected, the
			// stored last location is ignored.
			if(report != null)
			{
				if(report.ReportLocation != ReportLocation.Unknown)
				{
					if(SelectFolderOfReport(report) == true)
					{
						return;
					}
				}
			}

			// The last location and folder ID are read from the registry. A missing location value
			// gives 0 and a missing folder ID gives an empty string.
			exploreLocation = (ExploreLocation)rkGeneral.GetValue(selectedLocation, 0);
			string folderUID = (string)rkGeneral.GetValue(selectedFolderUID, "");
			Guid folderGuid = Guid.Empty;
			IFolder rootFolder = null;
			switch(exploreLocation)
			{
				// With no stored location, the global folder becomes the default, but no location
				// button is checked. In file-system-only mode nothing is chosen here, and the code
				// falls through to the file-system default below.
				case ExploreLocation.Unknown:
					if(!bFileSystemOnly)
					{
						UncheckLocationButtons();
						exploreLocation = ExploreLocation.GlobalFolder;
						// A stored ID that is not a valid GUID (for example an empty string or a
						// directory path) parses to Guid.Empty, so the root folder itself is
						// shown.
						try
						{
							folderGuid = new Guid(folderUID);
						}
						catch
						{
							folderGuid = Guid.Empty;
						}
						rootFolder = this.globalFolder;
					}
					break;
				case ExploreLocation.GlobalFolder:
					if(!bFileSystemOnly && this.globalFolder != null)
					{
						UncheckLocationButtons();
						this.btnGlobal.Checked = true;
						try
						{
							folderGuid = new Guid(folderUID);
						}
						catch
						{
							folderGuid = Guid.Empty;
						}
						rootFolder = this.globalFolder;
					}
					break;
				case ExploreLocation.LocalFolder:
					if(!bFileSystemOnly && this.localFolder != null)
					{
						UncheckLocationButtons();
						this.btnLocal.Checked = true;
						try
						{
							folderGuid = new Guid(folderUID);
						}
						catch
						{
							folderGuid = Guid.Empty;
						}
						rootFolder = this.localFolder;
					}
					break;
				case ExploreLocation.TemplatesFolder:
					if(this.templatesFolder != null)
					{
						UncheckLocationButtons();
						this.btnTemplates.Checked = true;
						try
						{
							folderGuid = new Guid(folderUID);
						}
						catch
						{
							folderGuid = Guid.Empty;
						}
						rootFolder = this.templatesFolder;
					}
					break;
				case ExploreLocation.MyComputer:
					UncheckLocationButtons();
					this.btnMyComp.Checked = true;
					break;
				case ExploreLocation.MyDocuments:
					UncheckLocationButtons();
					this.btnMyDocs.Checked = true;
					break;
				case ExploreLocation.MyNetwork:
					UncheckLocationButtons();
					this.btnMyNet.Checked = true;
					break;
			}

			// For catalog locations the stored folder is looked up under its root; e.g.
			// LocalFolder with a nested folder's ID opens that nested folder. If it was deleted,
			// the root opens instead.
			if(rootFolder != null)
			{
				if(folderGuid != Guid.Empty)
				{
					IFolder foundFolder = FindFolder(rootFolder, folderGuid);
					if(foundFolder != null)
					{
						FolderChanged(foundFolder, false);
						return;
					}
				}
				FolderChanged(rootFolder, false);
				return;
			}

			// File-system locations default to My Documents, or to My Computer when the documents
			// folder is null. For these locations the stored folder ID is a directory path, used
			// only if that directory still exists.
			object location = MY_COMPUTER;
			if(documentsFolder != null)
			{
				location = documentsFolder;
			}
			if(string.IsNullOrEmpty(folderUID))
			{
				if(exploreLocation == ExploreLocation.MyComputer)
				{
					location = MY_COMPUTER;
				}
				if(exploreLocation == ExploreLocation.MyDocuments)
				{
					location = documentsFolder;
				}
				if(exploreLocation == ExploreLocation.MyNetwork)
				{
					location = MY_NETWORK;
				}
			}
			else
			{
				DirectoryInfo directory = new DirectoryInfo(folderUID);
				if(directory.Exists)
				{
					location = directory;
				}
			}
			FolderChanged(location, false);
		}

		/// <summary>
		/// Finds the location and unckecks other locations
		/// </summary>
		private void UncheckLocationButtons()
		{
			// The six location buttons act as a radio group: callers clear all of them before
			// checking the one that matches the new location.
			this.btnGlobal.Checked = false;
			this.btnLocal.Checked = false;
			this.btnTemplates.Checked = false;
			this.btnMyComp.Checked = false;
			this.btnMyDocs.Checked = false;
			this.btnMyNet.Checked = false;
		}
		
		/// <summary>
		/// Initialize the combobox which shows use current location
		/// ""Global Folder\Access Database"etc
		/// </summary>
		private void InitializeComboBoxItems()
		{
			// A new ArrayList copies the main tree items, so later changes to the combo box data
			// source leave mainTreeItemsList untouched.
			finalTreeList = new ArrayList(this.mainTreeItemsList);
			cbTreeLocations.DataSource = finalTreeList;
		}

		/// <summary>
		/// A function to select the folder in which the current report exists.
		/// </summary>
		/// <param name="report">Report whose folder is to be selected.</param>
		private bool SelectFolderOfReport(IReport report)
		{
			if(report != null)
			{
				// A linked report stored in the file system is located by its file path, and the
				// dialog opens the directory that holds the file.
				if (report is ILinkedReport )
				{
					ILinkedReport linkedReport = report as ILinkedReport ;
					if (linkedReport.ReportLocation == ReportLocation.FileSystem)
					{
						FileInfo file = new FileInfo(linkedReport.FileFullPath);
						FolderChanged(file.Directory, false);
						return true;
					}
				}
				// Any other report is located through its catalog parent, which is not used in
				// file-system-only mode. Returns false when no location was selected, so the
				// caller can fall back to the stored one.
				if(!bFileSystemOnly)
				{
					IFolder folder = (IFolder) report.Parent;
					if(folder != null)
					{
						FolderChanged(folder, false);
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="parentFolder"></param>
		/// <returns></returns>
		private bool FillReportView(object parentFolder)
		{
			// Layout is suspended and a wait cursor shown while rows are added. Sorting is
			// switched off so the ListView does not re-sort on every insert.
			this.lvReports.SuspendLayout();
			Cursor cur = Cursor.Current;
			Cursor.Current = Cursors.WaitCursor;
			try
			{
				tbDescription.Text = string.Empty;
				tbDescription.Enabled = false;
				lvReports.Items.Clear();
				cbName.Items.Clear();
				lvReports.Sorting = SortOrder.None;

				// A null location leaves the cleared list. The finally block still runs, restoring
				// sorting, names, view type and cursor on every path, including early returns and
				// caught exceptions.
				if(parentFolder == null)
				{
					return false;
				}

				// Only catalog folders have editable descriptions, so the description box is
				// re-enabled only in this branch.
				if(parentFolder is IFolder)
				{
					tbDescription.Enabled = true;
					return FillReportView((IFolder)parentFolder);
				}
				else if(parentFolder is DirectoryInfo)
				{
					return FillReportView((DirectoryInfo)parentFolder);
				}
				else if(parentFolder is DriveInfo)
				{
					DriveInfo diDrive = (DriveInfo)parentFolder;
					// A drive that is not ready, such as an empty removable drive, shows an error
					// naming its label and root instead of being listed.
					if(!diDrive.IsReady)
					{
						appContext.Messages.Error(Strings.Error_DriveUnavailable,
							diDrive.VolumeLabel, diDrive.Name);
						return false;
					}
					else
					{
						return FillReportView(diDrive.RootDirectory);
					}
				}
				else if(parentFolder is SharedNetwork.SharedComputerInfo)
				{
					return FillReportView((SharedNetwork.SharedComputerInfo)parentFolder);
				}
				else if(parentFolder is string)
				{
					string location = (string)parentFolder;
					if(location == MY_COMPUTER)
					{
						// The My Computer and My Network rows are built once and cached. Later
						// visits re-add the cached ListViewItems instead of enumerating drives or
						// browsing the network again.
						if(listMyComputer.Count < 1)
						{
							DriveInfo[] drives = DriveInfo.GetDrives();
							MappedLocation[] mappedlocs = GetMappedLocations();
							foreach(DriveInfo di in drives)
							{
								AddDrive(di, mappedlocs);
							}
						}
						else
						{
							foreach(ListViewItem lvitem in listMyComputer)
							{
								this.lvReports.Items.Add(lvitem);
							}
						}
						return true;
					}
					else if(location == MY_NETWORK)
					{
						if(listMyNetwork.Count < 1)
						{
							SharedNetwork.NetworkBrowser nwb = 
									new SharedNetwork.NetworkBrowser(appContext);
							List<SharedNetwork.SharedComputerInfo> lstComps =
									new List<SharedNetwork.SharedComputerInfo>();

							lstComps = nwb.GetNetworkComputers();
							foreach(SharedNetwork.SharedComputerInfo sci in lstComps)
							{
								AddNetworkComp(sci);
							}
						}
						else
						{
							foreach(ListViewItem lvitem in listMyNetwork)
							{
								this.lvReports.Items.Add(lvitem);
							}
						}
						return true;
					}
					else
					{
						return false;
					}
				}
				else
				{
					return false;
				}
			}
			catch(Exception e)
			{
				return false;
			}
			finally
			{
				this.lvReports.Sorting = this.lastSortingOrder;
				this.FillReportNames();
				this.ChangeViewType(this.iViewType, false);
				this.lvReports.ResumeLayout();
				this.lvReports.PerformLayout();
				this.SortOutReportView(lastColumnIndexSort, false);
				Cursor.Current = cur;
			}
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="parentFolder"></param>
		/// <returns></returns>
		private bool FillReportView(IFolder parentFolder)
		{
			try
			{
				// Subfolders are added before reports, so with no sorting applied folders appear
				// first.
				foreach (IFolder fld in parentFolder.Folders)
				{
					this.AddFolderItem(fld);
				}
				foreach (IReport rp in parentFolder.Reports)
				{
					this.AddReportItem(rp);
				}
				return true;
			}
			catch (Exception e)
			{
				return false;
			}
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="parentFolder"></param>
		/// <returns></returns>
		private bool FillReportView(DirectoryInfo parentFolder)
		{
			try
			{
				// Hidden and system entries are skipped, and an exception on a single entry skips
				// only that entry. If listing the directories themselves fails, the method returns
				// false before any files are listed.
				foreach (DirectoryInfo dFolder in parentFolder.GetDirectories())
				{
					try
					{
						//ignore hidden folders
						if((dFolder.Attributes & FileAttributes.Hidden)
								== FileAttributes.Hidden ||
							(dFolder.Attributes & FileAttributes.System)
								== FileAttributes.System)
						{
							continue;
						}
						this.AddFolderItem(dFolder);
					}
					catch
					{
						//do nothing
					}
				}
			}
			catch (Exception e)
			{
				return false;
			}

			try
			{
				foreach (FileInfo frpt in parentFolder.GetFiles())
				{
					try
					{
						if((frpt.Attributes & FileAttributes.Hidden)
							== FileAttributes.Hidden ||
							(frpt.Attributes & FileAttributes.System)
							== FileAttributes.System)
						{
							//ignore hidden files
							continue;
						}
						this.AddReportItem(frpt);
					}
					catch
					{
						//do nothing
					}
				}
			}
			catch (Exception e)
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="sharedComp"></param>
		/// <returns></returns>
		private bool FillReportView(SharedNetwork.SharedComputerInfo sharedComp)
		{
			try
			{
				foreach(SharedNetwork.SharedResourcesInfo sri in sharedComp.SharedResources)
				{
					// Each share becomes a UNC path, e.g. computer SRV and share Reports give
					// \\SRV\Reports\. Only shares that exist and can be reached are added as
					// folder rows.
					string strLocation = "\\\\" + sharedComp.ComputerName + 
								"\\" + sri.SharedName + "\\";
					DirectoryInfo folder = new DirectoryInfo(strLocation);
					if(folder.Exists)
					{
						this.AddFolderItem(folder);
					}
				}
				return true;
			}
			catch (Exception e)
			{
				return false;
			}
		}

		/// <summary>
		/// 
		/// </summary>
		private void FillReportNames()
		{
			cbName.SuspendLayout();
			this.cbName.Items.Clear();
			// The name box is rebuilt from the rows that can be opened. Folder rows, and link rows
			// (whose Tag is a ShortcutInfo), do not appear in it.
			foreach (ListViewItem lvi in this.lvReports.Items)
			{
				if(lvi.Tag is IReport || lvi.Tag is System.IO.FileInfo)
				{
					this.cbName.Items.Add(lvi.Text);
				}
			}
			cbName.ResumeLayout();
		}

		/// <summary>
		/// Fill the save as form UI fields
		/// </summary>
		private void FillSaveAsFormFields(Torvodex.Reporting.ObjectModel.ReportType rt)
		{
			// Caption, default name and type list all depend on the report type being saved.
			this.Text = GetFormCaption(rt);
			cbName.Text = GetDefaultReportName(rt);
			fillReportType(rt);
		}

		/// <summary>
		/// Fill the open form UI fields and button states
		/// </summary>
		private void FillOpenFormFields()
		{
			this.Text = Strings.OpenReport;
			cbName.Text = "";

            this.cbType.SuspendLayout();
			this.cbType.Items.Clear();
			// With the newer Excel formats enabled, the filter entries also cover the xlsx, xlsm,
			// xltx and xltm extensions. Both lists have the same entries in the same order.
			if(bSupportXL2k7Formats == true)
			{
                this.cbType.Items.Add(Strings.UIOpenSave_SupportedReports + "(*.xml,*.alv,*.dar,*.xls,*.xlsx,*.xlsm,*.xlt,*.xltx,*.xltm,*.csv,*.txt)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_AdHoc + "(*.xml)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_AleaView + "(*.alv)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_DataLinkAdHoc + "(*.dar)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_Formula + "(*.xls,*.xlsx,*.xlsm)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_Templates + "(*.xlt,*.xltx,*.xltm)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_xml+ "(*.xml)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_csv+ "(*.csv)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_txt+ "(*.txt)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_backup + "(*.xlk)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_AllFiles + "(*.*)");
			}
			else
			{
				this.cbType.Items.Add(Strings.UIOpenSave_SupportedReports + "(*.xml,*.alv,*.dar,*.xls,*.xlt)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_AdHoc + "(*.xml)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_AleaView + "(*.alv)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_DataLinkAdHoc + "(*.dar)");
                this.cbType.Items.Add(Strings.UIOpenSave_ReportType_Formula + "(*.xls)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_Templates + "(*.xlt)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_xml + "(*.xml)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_csv + "(*.csv)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_txt + "(*.txt)");
				this.cbType.Items.Add(Strings.UIOpenSave_FormulaReport_backup + "(*.xlk)");
				this.cbType.Items.Add(Strings.UIOpenSave_ReportType_AllFiles + "(*.*)");
			}
			// The first entry, all supported reports, is selected by default.
			this.cbType.SelectedIndex = 0;
            this.cbType.ResumeLayout();
        }

		/// <summary>
		/// 
		/// </summary>
		/// <param name="prevFolder"></param>
		/// <param name="newFolder"></param>
		private void FillPreviousFolders(object prevFolder, object newFolder)
		{
			// Nothing is pushed for a null or unchanged location, or when the location is already
			// the most recent entry. These checks use reference equality, so only the same object
			// counts as a repeat.
			if(prevFolder == null)
			{
				return;
			}
			if(prevFolder == newFolder)
			{
				return;
			}
			if(this.previousFolders.Count > 0)
			{
				//only if this is a new folder
				if(prevFolder != this.previousFolders.Last.Value)
				{
					// The history is capped at STACK_SIZE: the oldest entry is dropped before a
					// new one is added. E.g. history [A,B] and leaving C gives [A,B,C].
					if(previousFolders.Count >= OpenSaveAsDialog.STACK_SIZE)
					{
						previousFolders.RemoveFirst();
					}
					previousFolders.AddLast(prevFolder);
					UpdateBackBtnList();
				}
			}
			else
			{
				previousFolders.AddLast(prevFolder);
				UpdateBackBtnList();
			}
		}

		/// <summary>
		/// 
		/// </summary>
		private void UpdateBackBtnList()
		{
			// The drop-down is rebuilt from the history, oldest first. Each item's Tag holds the
			// location the click handler returns to. Entries of any other type, such as DriveInfo,
			// get no menu item.
			this.ddbtnBack.DropDownItems.Clear();
			IEnumerator ie = this.previousFolders.GetEnumerator();
			ie.Reset();
			while(ie.MoveNext())
			{
				IFolder folder = null;
				DirectoryInfo directory = null;
				SharedNetwork.SharedComputerInfo sharedComp = null;
				ToolStripItem tsItem = null;
				if((folder = ie.Current as IFolder) != null)
				{
					tsItem = this.ddbtnBack.DropDownItems.Add(folder.LocalizedName);
					tsItem.Tag = folder;
					tsItem.Click += ddbtnBack_DropDownItemClick;
				}
				else if((directory = ie.Current as DirectoryInfo) != null)
				{
					tsItem = this.ddbtnBack.DropDownItems.Add(directory.Name);
					tsItem.Tag = directory;
					tsItem.Click += ddbtnBack_DropDownItemClick;
				}
				else if((ie.Current as string) == MY_COMPUTER)
				{
					tsItem = this.ddbtnBack.DropDownItems.Add(btnMyComp.Text);
					tsItem.Tag = MY_COMPUTER;
					tsItem.Click += ddbtnBack_DropDownItemClick;
				}
				else if((ie.Current as string) == MY_NETWORK)
				{
					tsItem = this.ddbtnBack.DropDownItems.Add(this.btnMyNet.Text);
					tsItem.Tag = MY_NETWORK;
					tsItem.Click += ddbtnBack_DropDownItemClick;
				}
				else if((sharedComp = ie.Current as SharedNetwork.SharedComputerInfo) != null)
				{
					tsItem = ddbtnBack.DropDownItems.Add(sharedComp.ComputerName);
					tsItem.Tag = sharedComp;
					tsItem.Click += ddbtnBack_DropDownItemClick;
				}
			}
		}

		/// <summary>
		/// 
		/// </summary>
		private void GetMainFolders()
		{
			if (bFileSystemOnly == false)
			{
				// If the catalog holds more than one folder of a type, the last one enumerated is
				// kept. In file-system-only mode the three catalog fields are not set here.
				foreach (IFolder folder in this.reportCatalog.Folders)
				{
					if (folder.FolderType == FolderTypeEnum.Global)
					{
						globalFolder = folder;
					}
					if (folder.FolderType == FolderTypeEnum.Local)
					{
						localFolder = folder;
					}
					if (folder.FolderType == FolderTypeEnum.Templates)
					{
						templatesFolder = folder;
					}
				}
			}
			documentsFolder = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Personal));
			desktopFolder = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="file"></param>
		private ListViewItem AddReportItem(FileInfo file)
		{
			int imageIndex = -1;
			// Files not matching the selected type filter are skipped, and so are files for which
			// no icon index is found; both return null.
			if(FilterFilesBycbTypeAndExtensionSelection(file))
			{
				string strType = "";
				bool bIsLink = CompareStrings(file.Extension, ".lnk", false);
				ShortcutInfo sci = null;
				// A shortcut is listed only when its target is valid. Its icon index depends on
				// whether the target is local, and its Tag is the ShortcutInfo, not the .lnk file.
				if(bIsLink)
				{
					sci = new ShortcutInfo(file);
					if(sci == null || !sci.IsValid)
					{
						return null;
					}
					strType = Strings.UIOpenSave_ReportType_Link;
					imageIndex	= (sci.TargetIsLocal)?
										120 : 121;
				}
				else
				{
					imageIndex = GetIconIndexFromFileInfo(file, ref strType);
				}
				if(imageIndex <= -1)
				{
					return null;
				}
				// The row text drops the extension, e.g. Sales.xls is listed as Sales.
				string strFile = Path.GetFileNameWithoutExtension(file.Name);
				cbName.Items.Add(strFile);
				
				ListViewItem lvi = this.lvReports.Items.Add(strFile, imageIndex);
				lvi.Tag = (!bIsLink)? (object)file : (object)sci;
				lvi.Name = strFile;
				
				ListViewItem.ListViewSubItem lvsi = lvi.SubItems.Add(strType);
				// Sub-item Tags number the columns 1 to 3: type, last write time and full path.
				// Catalog rows use the same numbers for type, description and unique name.
				lvsi.Tag = 1;
				lvsi = lvi.SubItems.Add(file.LastWriteTime.ToString(currentCulture));
				lvsi.Tag = 2;
				lvsi = lvi.SubItems.Add(file.FullName);
				lvsi.Tag = 3;
				return lvi;
			}
			return null;
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="report"></param>
		private ListViewItem AddReportItem(IReport report)
		{
			int imageIndex = -1;
			if(FilterIReportsBycbTypeAndExtensionSelection(report))
			{
				string strType = "";
				imageIndex = GetIconIndexFromIReport(report, ref strType);
				if(imageIndex <= -1)
				{
					return null;
				}
				cbName.Items.Add(report.LocalizedName);
				ListViewItem lvi = this.lvReports.Items.Add(report.LocalizedName, imageIndex);
				lvi.Tag = report;
				lvi.Name = report.LocalizedName;
				ListViewItem.ListViewSubItem lvsi = null;
				lvsi = lvi.SubItems.Add(strType);
				lvsi.Tag = 1;
				lvsi = lvi.SubItems.Add(report.Description);
				lvsi.Tag = 2;
				lvsi = lvi.SubItems.Add(report.UniqueName);
				lvsi.Tag = 3;
				return lvi;
			}
			return null;
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="dir"></param>
		private ListViewItem AddFolderItem(DirectoryInfo dir)
		{
			// Directory rows take their icon from the location and show the directory type, last
			// access time and full path.
			int imageIndex = GetImageIndexForLocation(dir, false);
			ListViewItem lvi = this.lvReports.Items.Add(dir.Name, imageIndex);
			lvi.Tag = dir;
			lvi.Name = dir.Name;
			ListViewItem.ListViewSubItem lvsi = lvi.SubItems.Add(
					Strings.UIOpenSave_FolderType_Directory);
			lvsi.Tag = 1;
			lvsi = lvi.SubItems.Add(dir.LastAccessTime.ToString(currentCulture));
			lvsi.Tag = 2;
			lvsi = lvi.SubItems.Add(dir.FullName);
			lvsi.Tag = 3;
			return lvi;
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="folder"></param>
		private ListViewItem AddFolderItem(IFolder folder)
		{
			int imageIndex = GetImageIndexForLocation(folder, false);
			if(imageIndex <= -1)
				return null;

			ListViewItem lvi = this.lvReports.Items.Add(folder.LocalizedName,
					imageIndex);
			lvi.Tag = folder;
			lvi.Name = folder.LocalizedName;
			ListViewItem.ListViewSubItem lvsi = null;

			switch(folder.FolderType)
			{
				// System folders are labelled with the local folder type.
				case FolderTypeEnum.System :
				case FolderTypeEnum.Local :
					lvsi = lvi.SubItems.Add(Strings.UIOpenSave_FolderType_LocalF);
					break;
				case FolderTypeEnum.Global :
					lvsi = lvi.SubItems.Add(Strings.UIOpenSave_FolderType_GlobalF);
					break;
				case FolderTypeEnum.Templates:
					lvsi = lvi.SubItems.Add(Strings.UIOpenSave_FolderType_TemplatesF);
					break;
			}
			lvsi.Tag = 1;
			lvsi = lvi.SubItems.Add(folder.Description);
			lvsi.Tag = 2;
			lvsi = lvi.SubItems.Add(folder.UniqueName);
			lvsi.Tag = 3;
			return lvi;
		}

		#endregion
	}
}
