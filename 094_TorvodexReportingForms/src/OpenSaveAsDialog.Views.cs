/*
 * Builds and drives the navigation part of the open/save dialog. It fills a location tree from the
 * report catalog folders, the desktop, My Documents, drives and network computers, keeps that tree
 * in step with the current selection, and updates the details-view headers, sort arrows, enabled
 * states and the icon or tree layout. FillTreeNode loads a node's children and picks the source
 * from the runtime type of the node's UserData: a catalog folder, a directory, a drive, a network
 * computer, or the My Computer and My Network marker strings. FindAndFillChosenLocationInTreeView
 * turns the current selection into a tree node. It builds the ancestor chain of the directory or
 * folder and walks it downward, filling and opening each level before it searches the next. The
 * listMyComputer and listMyNetwork items act as a cache that FillTreeNode reuses, and
 * RefreshDialog clears them to force a fresh enumeration.
 */
namespace Torvodex.Reporting.Forms
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Management;
    using System.Windows.Forms;
    using Torvodex.Common.Controls;
    using AlnoLix.ObjectModel;
    using Torvodex.ListControls;
    using Torvodex.Reporting.Common.Logging;
    using Torvodex.Reporting.Forms.Properties;
    using Torvodex.Reporting.Forms.Resources;
    using Torvodex.Reporting.ObjectModel;
    using Torvodex.Reporting.Controls.Exceptions;
    using Torvodex.Reporting.Security.ObjectModel;
    using AG = Agora.Gateway;
    using V2 = AlnoLix.Tree.Node.V2;
    using AlnoLix.Tools;
    using SortOrder = System.Windows.Forms.SortOrder;

    public partial class OpenSaveAsDialog : Form
    {
        #region Private Methods

        /// <summary>
        /// Update the header for the lists based on the type of form and selected folder type
        /// </summary>
        private void UpdateColumnsInView()
        {
            // Column headers exist only in the details view. In every other view the method
            // returns before the headers are touched, and no sort arrow is drawn.
            if (iViewType != (int)ViewType.Details)
                return;

            // In the details view the first two headers never change; only the third and fourth
            // depend on the location being explored. The code indexes columns 0 to 3, so the list
            // must have at least four columns.
            this.lvReports.Columns[0].Text = Strings.UIOpenSave_Column_Name;
            this.lvReports.Columns[1].Text = Strings.UIOpenSave_Column_Type;
            switch (exploreLocation)
            {
                case ExploreLocation.GlobalFolder:
                case ExploreLocation.LocalFolder:
                case ExploreLocation.TemplatesFolder:
                    this.lvReports.Columns[2].Text = Strings.UIOpenSave_Column_Description;
                    this.lvReports.Columns[3].Text = Strings.UIOpenSave_Column_UniqueName;
                    break;
                case ExploreLocation.MyComputer:
                case ExploreLocation.MyDocuments:
                    // With no selected directory the last two columns are headed Label and
                    // FreeSpace; once a directory is selected they become access time and full
                    // path.
                    if (SelectedDirectory != null)
                    {
                        this.lvReports.Columns[2].Text = Strings.UIOpenSave_Column_AccesTime;
                        this.lvReports.Columns[3].Text = Strings.UIOpenSave_Column_FullPath;
                    }
                    else
                    {
                        this.lvReports.Columns[2].Text = Strings.UIOpenSave_Column_Label;
                        this.lvReports.Columns[3].Text = Strings.UIOpenSave_Column_FreeSpace;
                    }
                    break;
                case ExploreLocation.MyNetwork:
                    // A selected network computer gets the same headers as a directory. Only when
                    // neither a directory nor a computer is selected do the columns read host name
                    // and remark.
                    if (SelectedDirectory != null || selectedFolder is SharedNetwork.SharedComputerInfo)
                    {
                        this.lvReports.Columns[2].Text = Strings.UIOpenSave_Column_AccesTime;
                        this.lvReports.Columns[3].Text = Strings.UIOpenSave_Column_FullPath;
                    }
                    else
                    {
                        this.lvReports.Columns[2].Text = Strings.UIOpenSave_Column_Hostname;
                        this.lvReports.Columns[3].Text = Strings.UIOpenSave_Column_Remark;
                    }
                    break;
                default:
                    // Any other location blanks all four headers through CleanColumnsInView.
                    CleanColumnsInView();
                    break;
            }

            // The header texts were just overwritten without a sort marker, so the arrow is
            // reapplied to the sorted column afterwards; without this call the details view would
            // show no sort direction.
            UpdateColumnsToSorting();
        }

        /// <summary>
        /// Update some UI components like column headers, sorting icons,
        /// form fields regarding the current form configuration (main or sub detail)
        /// </summary>
        private void UpdateColumnsToSorting()
        {
            // A value of -1 means no column has been sorted yet, and the arrow then goes on the
            // first column.
            int iCIndex = lastColumnIndexSort;
            if (iCIndex == -1)
                iCIndex = 0;

            foreach (ColumnHeader ch in this.lvReports.Columns)
            {
                // TrimEnd removes any trailing run of spaces, ▼ and ▲ characters, so the old
                // marker is stripped before a new one is added. For example "Name   ▲" becomes
                // "Name". Trailing spaces that belong to the text are removed as well, so a blank
                // " " header becomes empty.
                ch.Text = ch.Text.TrimEnd("   ▼".ToCharArray()).TrimEnd("   ▲".ToCharArray());
                if (ch.Index == iCIndex)
                {
                    string sChar = "";
                    string sOldText = ch.Text;
                    // With SortOrder.None neither branch matches and sChar stays empty, so the
                    // sorted column shows no arrow. With ascending order, "Type" turns into "Type
                    // ▲".
                    if (lastSortingOrder == SortOrder.Ascending)
                        sChar += "   ▲";
                    else if (lastSortingOrder == SortOrder.Descending)
                        sChar += "   ▼";
                    ch.Text = sOldText + sChar;
                }
            }
        }

        /// <summary>
        /// Puts a single space into each of the four headers. Like UpdateColumnsInView, it does
        /// nothing outside the details view.
        /// </summary>
        private void CleanColumnsInView()
        {
            if (iViewType != (int)ViewType.Details)
                return;

            this.lvReports.Columns[0].Text = " ";
            this.lvReports.Columns[1].Text = " ";
            this.lvReports.Columns[2].Text = " ";
            this.lvReports.Columns[3].Text = " ";
        }

        /// <summary>
        /// Does nothing while no folder is selected. The cached drive and network-computer items
        /// are cleared first, so FillTreeNode, reached through RefreshTreeView, enumerates drives
        /// and network computers again instead of rebuilding them from the old list items.
        /// </summary>
        private void RefreshDialog()
        {
            if (this.selectedFolder != null)
            {
                this.listMyComputer.Clear();
                this.listMyNetwork.Clear();
                FillReportView(this.selectedFolder);
                RefreshTreeView();
                UpdateColumnsInView();
                UpdateButtonStates();
            }
        }

        /// <summary>
        /// Reloads the children of the selected tree node and replaces the existing ones because
        /// removeChilds is true. It does nothing when no node is selected.
        /// </summary>
        private void RefreshTreeView()
        {
            if (SelectedNode != null)
                FillTreeNode(SelectedNode, true);
        }

        /// <summary>
        /// Switches the dialog between usable and locked. Disabling also empties the report list
        /// and sets btnOpenSave enabled, so that button stays usable while the rest is greyed out.
        /// Enabling leaves btnOpenSave as it was.
        /// </summary>
        private void EnableAllComponents(bool bEnable)
        {
            cbName.Enabled = bEnable;
            cbType.Enabled = bEnable;
            tbDescription.Enabled = bEnable;
            cbTreeLocations.Enabled = bEnable;
            cbTreeLocationsTextBox.Enabled = bEnable;
            pbIcon.Enabled = bEnable;
            if (bEnable == false)
            {
                pbIcon.BackColor = SystemColors.Control;
                this.lvReports.Items.Clear();
                this.btnOpenSave.Enabled = true;
            }
            else
                pbIcon.BackColor = SystemColors.Window;

            lvbTreeLocations.Enabled = bEnable;
            tbLocationPath.Enabled = bEnable;

            lvReports.Enabled = bEnable;
            ddbtnBack.Enabled = bEnable;
            btnLevelUp.Enabled = bEnable;
            btnRefresh.Enabled = bEnable;
            btnDelete.Enabled = bEnable;
            btnNewFolder.Enabled = bEnable;
            ddbtnView.Enabled = bEnable;

            // Each repository location button needs both the enable flag and a loaded folder. A
            // null globalFolder, localFolder or templatesFolder keeps its button disabled even
            // when bEnable is true.
            btnGlobal.Enabled = bEnable && globalFolder != null;
            btnLocal.Enabled = bEnable && localFolder != null;
            btnTemplates.Enabled = bEnable && templatesFolder != null;
            // When saving a SubReport, Matrix, Crosstab or Table report, the templates button is
            // turned off. The same four types disable the templates tree node in
            // FillMainItemsInTreeStructures, so the two checks should be changed together.
            if (IsSavingDialog && btnTemplates.Enabled)
                btnTemplates.Enabled = (reportType != ReportType.SubReport
                    && reportType != ReportType.Matrix
                    && reportType != ReportType.Crosstab
                    && reportType != ReportType.Table);
            btnMyComp.Enabled = bEnable;
            btnMyDocs.Enabled = bEnable;
            btnMyNet.Enabled = bEnable;
            mainContextMenu.Enabled = bEnable;
            cmiRefresh.Enabled = bEnable;
            cmiBack.Enabled = bEnable;
            cmiView.Enabled = bEnable;
            cmiNewFolder.Enabled = bEnable;
            cmiDelete.Enabled = bEnable;
            cmiAppearLarge.Enabled = bEnable;
            cmiAppearSmall.Enabled = bEnable;
            cmiAppearTree.Enabled = bEnable;
        }

        /// <summary>
        /// Apply the appearance (normal, icons, preview ...) of the dialog according to its type
        /// </summary>
        private void OnChangedAppearance()
        {
            // All three menu checks are cleared first, so exactly one is checked after the switch.
            this.cmiAppearSmall.Checked = false;
            this.cmiAppearLarge.Checked = false;
            this.cmiAppearTree.Checked = false;
            switch (appearanceType)
            {
                case AppearanceType.SmallIcons:
                    // Small icons use 16-pixel images with the text beside them. Large icons use
                    // 32-pixel images with the text below, centred.
                    this.OnIconListAppearanceSelected(16, TextImageRelation.ImageBeforeText, ContentAlignment.MiddleLeft);
                    this.cmiAppearSmall.Checked = true;
                    break;
                case AppearanceType.LargeIcons:
                    this.OnIconListAppearanceSelected(32, TextImageRelation.ImageAboveText, ContentAlignment.MiddleCenter);
                    this.cmiAppearLarge.Checked = true;
                    break;
                case AppearanceType.Tree:
                    this.OnTreeViewAppearanceSelected();
                    this.cmiAppearTree.Checked = true;
                    break;
                // An unrecognised appearance value is replaced by LargeIcons in the field itself,
                // so later reads of appearanceType agree with what is shown.
                default:
                    this.appearanceType = AppearanceType.LargeIcons;
                    this.OnIconListAppearanceSelected(32, TextImageRelation.ImageAboveText, ContentAlignment.MiddleCenter);
                    this.cmiAppearLarge.Checked = true;
                    break;
            }
            this.Invalidate();
        }

        /// <summary>
        /// Switches to the tree layout. The icon toolbar and the combo-box location controls are
        /// hidden, the tree and path box are shown, and the splitter is unlocked at the distance
        /// saved by OnIconListAppearanceSelected.
        /// </summary>
        private void OnTreeViewAppearanceSelected()
        {
            this.vToolStrip.Visible = false;
            this.cbTreeLocationsTextBox.Visible = false;
            this.pbIcon.Visible = false;
            this.cbTreeLocations.Visible = false;
            this.tbLocationPath.Visible = true;
            this.lvbTreeLocations.Visible = true;
            this.splitContainer1.IsSplitterFixed = false;
            this.splitContainer1.SplitterDistance = this.splitterLoc;
            // The tree is not rebuilt here (false). The current selection is looked up in the
            // existing nodes, and its ancestors are filled and opened as needed.
            FindAndFillChosenLocationInTreeView(false);
        }

        private void OnIconListAppearanceSelected(int iIconSize, TextImageRelation tir, ContentAlignment ca)
        {
            // The current splitter distance is saved before it is forced to 109 and locked, so
            // switching back to the tree layout can restore the width the user had.
            this.splitterLoc = this.splitContainer1.SplitterDistance;
            this.splitContainer1.SplitterDistance = 109;
            this.splitContainer1.IsSplitterFixed = true;
            this.lvbTreeLocations.Visible = false;
            this.tbLocationPath.Visible = false;
            this.vToolStrip.Visible = true;
            // Every toolbar item gets the same image size, text/image relation and alignment, so
            // all location buttons lay out alike.
            this.vToolStrip.ImageScalingSize = new System.Drawing.Size(new Point(iIconSize, iIconSize));
            foreach (ToolStripItem tsi in vToolStrip.Items)
            {
                tsi.TextImageRelation = tir;
                tsi.TextAlign = ca;
                tsi.ImageAlign = ca;
            }
            this.cbTreeLocations.Visible = true;
            this.cbTreeLocationsTextBox.Visible = true;
            this.pbIcon.Visible = true;
            SetButtonIcons(true);
            UpdateIconListButtons();
        }

        /// <summary>
        /// Rebuilds the fixed part of the location tree from scratch. Every existing child of the
        /// root is removed first, so repeated calls do not duplicate nodes.
        /// </summary>
        private void FillMainItemsInTreeStructures()
        {
            ((INode)this.ldbLocations.RootNode).RemoveChilds(true);

            ITreeNode root;
            ITreeNode globalNode;
            ITreeNode localNode;
            ITreeNode templatesNode;
            // Repository nodes are added only when the dialog is not limited to the file system.
            // The catalog node sits at level 0, and the global, local and templates nodes sit at
            // level 1 under it.
            if (!this.bFileSystemOnly)
            {
                root = this.ldbLocations.RootNode.AddChild(reportCatalog.UniqueName, repositoryIconList, false, false, 0);
                root.UserData = this.reportCatalog;

                // The fourth AddChild argument is true only when the folder exists and has
                // subfolders. A missing folder still gets a node, but that node is marked
                // Disabled.
                globalNode = root.AddChild(GlobalFolderLocalizedName, globalIconList, false, globalFolder != null && globalFolder.Folders.Count > 0, 1);
                globalNode.UserData = this.globalFolder;
                globalNode.Disabled = (globalFolder == null);

                localNode = root.AddChild(LocalFolderLocalizedName, localIconList, false, localFolder != null && localFolder.Folders.Count > 0, 1);
                localNode.UserData = this.localFolder;
                localNode.Disabled = (localFolder == null);

                templatesNode = root.AddChild(TemplateFolderLocalizedName, templatesIconList, false, templatesFolder != null && templatesFolder.Folders.Count > 0, 1);
                templatesNode.UserData = this.templatesFolder;
                templatesNode.Disabled = (templatesFolder == null);

                // Same report-type rule as the templates button in EnableAllComponents; it only
                // ever tightens a node that is not already disabled.
                if (IsSavingDialog && templatesNode.Disabled == false)
                    templatesNode.Disabled = (reportType == ReportType.SubReport
                        || reportType == ReportType.Matrix
                        || reportType == ReportType.Crosstab
                        || reportType == ReportType.Table);

                // The catalog node cannot itself be selected, and it is opened so its three
                // folders are visible at once.
                root.IsSelectable = false;
                root.Opened = true;
                root.CheckBoxDisabled = true;
                root.UserData = this.reportCatalog;
            }

            // The desktop node is added in every mode, with My Documents, My Computer and My
            // Network as its first children.
            ITreeNode myDesktopNode = this.ldbLocations.RootNode.AddChild(Strings.UIOpenSave_MyDesktop, desktopIconList, false, false, 0);
            myDesktopNode.UserData = desktopFolder;

            ITreeNode myDocsNode = myDesktopNode.AddChild(btnMyDocs.Text, myDocsIconList, false, documentsFolder.GetDirectories().Length > 0, 1);
            myDocsNode.UserData = documentsFolder;

            // My Computer is filled straight away, from DriveInfo.GetDrives or the cached
            // listMyComputer items, and then opened. My Network only gets an expandable node here
            // and is filled later, for example by FillAndExpandParentFolders.
            ITreeNode myCompNode = myDesktopNode.AddChild(btnMyComp.Text, myCompIconList, false, true, 1);
            myCompNode.UserData = MY_COMPUTER;
            FillTreeNode(myCompNode, true);
            myCompNode.Opened = true;
            myCompNode.CheckBoxDisabled = true;

            ITreeNode myNetNode = myDesktopNode.AddChild(btnMyNet.Text, myNetIconList, false, true, 1);
            myNetNode.UserData = MY_NETWORK;
            myNetNode.CheckBoxDisabled = true;

            // removeChilds is false here, so the desktop's own subfolders are appended after the
            // three fixed children; passing true would delete those children.
            FillTreeNode(myDesktopNode, false);
            myDesktopNode.IsSelectable = true;
            myDesktopNode.Opened = true;
            myDesktopNode.CheckBoxDisabled = true;

            // The built nodes are recorded in mainTreeItemsList. FillAndExpandParentFolders for a
            // network computer searches this list by text to find the My Network node.
            foreach (ITreeNode itn in this.ldbLocations.GetNodes(0, int.MaxValue))
                this.mainTreeItemsList.Add(itn);
        }

        /// <summary>
        /// Gets the child folders of the node's folder and fills them in the tree node.
        /// </summary>
        /// <param name="expandingNode">The parent folder of childfolder</param>
        private void FillTreeNode(ITreeNode expandingNode, bool removeChilds)
        {
            // The wait cursor is shown while directories, drives or the network are read. The
            // previous cursor is restored in finally, including on an early return or an error.
            Cursor cur = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                if (removeChilds)
                    expandingNode.RemoveChilds(true);
                int[] iconIndexList = this.folderIconList;
                // Children are always one level below the node being filled, and they use the
                // plain folder icons unless a branch below picks another set.
                int subNodeLevel = expandingNode.Level + 1;
                if (expandingNode.UserData is IFolder)
                {
                    #region Folders from Map
                    IFolder folder = expandingNode.UserData as IFolder;
                    // Catalog folders choose their icon set by folder type; types not listed keep
                    // the plain folder icons.
                    switch (folder.FolderType)
                    {
                        case FolderTypeEnum.Local:
                        case FolderTypeEnum.MyReports:
                            iconIndexList = this.localIconList;
                            break;
                        case FolderTypeEnum.Global:
                            iconIndexList = this.globalIconList;
                            break;
                        case FolderTypeEnum.Templates:
                            iconIndexList = this.templatesIconList;
                            break;
                    }
                    ITreeNode newNode = null;
                    foreach (IFolder subFolder in folder.Folders)
                    {
                        // Each child is added inside its own try, so a subfolder that throws is
                        // skipped while the rest are still added.
                        try
                        {
                            // With REPOSITORY_SECURITY_CHECK on, a subfolder is listed only if its
                            // Permission includes the Read flag. With it off, every subfolder is
                            // listed.
                            if (REPOSITORY_SECURITY_CHECK == false || (subFolder.Permission & MapPermission.Read) == MapPermission.Read)
                            {
                                newNode = expandingNode.AddChild(subFolder.LocalizedName, iconIndexList, false, subFolder.Folders.Count > 0, subNodeLevel);
                                newNode.UserData = subFolder;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }
                    #endregion
                }
                else if (expandingNode.UserData is DirectoryInfo)
                {
                    #region Folders from FileSystem
                    DirectoryInfo folder = expandingNode.UserData as DirectoryInfo;
                    ITreeNode fsiNode = null;
                    foreach (DirectoryInfo subFolder in folder.GetDirectories())
                    {
                        try
                        {
                            // Hidden and system directories are never shown. The child's own
                            // GetDirectories call sets the expandable flag. If that call throws,
                            // for instance on an unreadable folder, AddChild is never reached and
                            // that child is left out.
                            if ((subFolder.Attributes & System.IO.FileAttributes.Hidden) == System.IO.FileAttributes.Hidden
                                || (subFolder.Attributes & System.IO.FileAttributes.System) == System.IO.FileAttributes.System)
                                continue;

                            fsiNode = expandingNode.AddChild(subFolder.Name, iconIndexList, false, subFolder.GetDirectories().Length > 0, subNodeLevel);
                            fsiNode.UserData = subFolder;
                        }
                        catch (Exception)
                        {
                        }
                    }
                    #endregion
                }
                else if (expandingNode.UserData is DriveInfo)
                {
                    #region Folders from FileSystem on Drive
                    // A drive node is filled from its root directory, using the same hidden/system
                    // filter and child test as a directory node.
                    DirectoryInfo folder = (expandingNode.UserData as DriveInfo).RootDirectory;
                    ITreeNode fsiNode = null;
                    foreach (DirectoryInfo subFolder in folder.GetDirectories())
                    {
                        try
                        {
                            if ((subFolder.Attributes & System.IO.FileAttributes.Hidden) == System.IO.FileAttributes.Hidden
                                || (subFolder.Attributes & System.IO.FileAttributes.System) == System.IO.FileAttributes.System)
                                continue;

                            fsiNode = expandingNode.AddChild(subFolder.Name, iconIndexList, false, subFolder.GetDirectories().Length > 0, subNodeLevel);
                            fsiNode.UserData = subFolder;
                        }
                        catch (Exception)
                        {
                        }
                    }
                    #endregion
                }
                else if (expandingNode.UserData is SharedNetwork.SharedComputerInfo)
                {
                    #region Shared folders from network
                    SharedNetwork.SharedComputerInfo folder = expandingNode.UserData as SharedNetwork.SharedComputerInfo;
                    // Returning inside the try still restores the cursor through finally.
                    if (folder == null)
                        return;
                    ITreeNode child = null;
                    foreach (SharedNetwork.SharedResourcesInfo subFolder in folder.SharedResources)
                    {
                        if (subFolder != null)
                        {
                            try
                            {
                                if (subFolder != null)
                                {
                                    // Each share is addressed as a UNC path; computer HOST and
                                    // share Reports give \\HOST\Reports\. Only shares whose
                                    // directory exists are added. Each one is marked expandable
                                    // without reading its contents and uses the plain folder
                                    // icons.
                                    string sName = "\\\\" + folder.ComputerName + "\\" + subFolder.SharedName + "\\";
                                    DirectoryInfo dirInfo = new DirectoryInfo(sName);
                                    if (dirInfo.Exists == true)
                                    {
                                        child = expandingNode.AddChild(dirInfo.Name, iconIndexList, false, true, subNodeLevel);
                                        child.UserData = dirInfo;
                                    }
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    #endregion
                }
                else if (expandingNode.UserData is string)
                {
                    if ((expandingNode.UserData as String) == MY_COMPUTER)
                    {
                        #region Fill drives to myComputer node
                        // Network drives named in this mapped-locations dictionary are shown under
                        // the mapped text, while UserData still holds the DriveInfo.
                        IDictionary<string, string> dictionaryUnits = this.GetMappedLocations();
                        ITreeNode child = null;
                        DriveInfo[] dInfs = null;
                        // When the list already holds drive items, their Tag objects are reused
                        // instead of calling DriveInfo.GetDrives. A Tag that is not a DriveInfo
                        // becomes null and is skipped below.
                        if (this.listMyComputer.Count > 0)
                        {
                            int iI = 0;
                            dInfs = new DriveInfo[this.listMyComputer.Count];
                            foreach (ListViewItem lvItem in this.listMyComputer)
                            {
                                dInfs[iI++] = (lvItem.Tag as DriveInfo);
                            }
                        }
                        else
                            dInfs = DriveInfo.GetDrives();

                        foreach (DriveInfo dInf in dInfs)
                        {
                            if (dInf != null)
                            {
                                try
                                {
                                    switch (dInf.DriveType)
                                    {
                                        case DriveType.CDRom:
                                            iconIndexList = this.dvdIconList;
                                            break;
                                        case DriveType.Fixed:
                                            iconIndexList = this.hddIconList;
                                            break;
                                        case DriveType.Network:
                                            iconIndexList = this.lanIconListOnline;
                                            break;
                                        case DriveType.Removable:
                                            iconIndexList = this.flashIconList;
                                            break;
                                    }
                                    child = expandingNode.AddChild(dInf.Name, iconIndexList, false, true, subNodeLevel);
                                    // The lookup runs only for network drives and only when the
                                    // dictionary is non-empty. The drive name, such as Z:\, is the
                                    // key.
                                    if (dInf.DriveType == DriveType.Network && dictionaryUnits != null && dictionaryUnits.Count > 0 && dictionaryUnits.Keys.Contains(dInf.Name))
                                        child.Text = dictionaryUnits[dInf.Name];
                                    child.UserData = dInf;
                                }
                                catch (Exception)
                                {
                                }
                            }
                        }
                        #endregion
                    }
                    else if ((expandingNode.UserData as String) == MY_NETWORK)
                    {
                        #region Fill HostNames
                        ITreeNode child = null;
                        List<SharedNetwork.SharedComputerInfo> hInfs = null;
                        // Computers are taken from the cached list items when there are any;
                        // otherwise a NetworkBrowser enumerates them afresh.
                        if (this.listMyNetwork.Count > 0)
                        {
                            hInfs = new List<SharedNetwork.SharedComputerInfo>(this.listMyNetwork.Count);
                            foreach (ListViewItem lvItem in this.listMyNetwork)
                            {
                                hInfs.Add(lvItem.Tag as SharedNetwork.SharedComputerInfo);
                            }
                        }
                        else
                        {
                            SharedNetwork.NetworkBrowser browser = new SharedNetwork.NetworkBrowser(appContext);
                            hInfs = browser.GetNetworkComputers();
                        }

                        foreach (SharedNetwork.SharedComputerInfo hInf in hInfs)
                        {
                            try
                            {
                                if (hInf != null)
                                {
                                    // Every computer node uses the online LAN icons and is marked
                                    // expandable. Its shares are read only when that node itself
                                    // is filled.
                                    child = expandingNode.AddChild(hInf.ComputerName, this.lanIconListOnline, false, true, subNodeLevel);
                                    child.UserData = hInf;
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }

                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                // An error outside the per-child handlers, such as the parent directory failing to
                // list, is reported as a warning through appContext and not rethrown.
                this.appContext.Messages.Warning(ex);
            }
            finally
            {
                Cursor.Current = cur;
            }
        }

        /// <summary>
        /// Fill and expand tree structure for chosen location (when open-save dialog expands to realize its context)  
        /// </summary>
        private void FindAndFillChosenLocationInTreeView(bool bReinitilize)
        {
            // Layout is suspended while nodes are added and resumed in finally. With bReinitilize
            // true, the fixed tree is rebuilt before the search.
            this.lvbTreeLocations.SuspendLayout();
            if (bReinitilize == true)
                FillMainItemsInTreeStructures();            
            try
            {
                // find item
                if (this.selectedFolder != null)
                {
                    if (SelectedFolder != null)
                    {
                        ITreeNode nodeSearched = null;
                        IFolder foldNode = null;
                        if (SelectedNode != null)
                            foldNode = SelectedNode.UserData as IFolder;

                        if (foldNode != null)
                        {
                            // A catalog folder has three cases. If the selected node already shows
                            // the folder, it is just reselected and refilled. If the selected node
                            // is its parent, the child is looked up there. Otherwise the whole
                            // ancestor chain is expanded from the top.
                            if (CompareStrings(foldNode.UniquePath, SelectedFolder.UniquePath))
                            {
                                SelectFoundNode(SelectedNode, SelectedNode.Parent);
                                return;
                            }
                            else if (SelectedFolder.Parent != null && CompareStrings(foldNode.UniquePath, SelectedFolder.Parent.UniquePath))
                                nodeSearched = SelectedNode;
                            else
                                nodeSearched = FillAndExpandParentFolders(SelectedFolder);
                        }
                        else
                            nodeSearched = FillAndExpandParentFolders(SelectedFolder);

                        if (nodeSearched != null)
                        {
                            ITreeNode searchedChild = GetNodeFromUserData(nodeSearched, this.SelectedFolder);
                            SelectFoundNode(searchedChild, nodeSearched);
                        }
                    }
                    else if (SelectedDirectory != null)
                    {
                        ITreeNode nodeSearched = null;
                        DirectoryInfo dirNode = null;
                        if (SelectedNode != null)
                        {
                            if (SelectedNode.UserData is DirectoryInfo)
                                dirNode = SelectedNode.UserData as DirectoryInfo;
                            else if (SelectedNode.UserData is DriveInfo)
                                dirNode = (SelectedNode.UserData as DriveInfo).RootDirectory;
                            else if (SelectedNode.UserData is SharedNetwork.SharedComputerInfo)
                            {
                                // A selected computer node counts as the parent when the
                                // directory's path contains the computer name and the directory
                                // has no Parent, as for a share root such as \\HOST\Reports\.
                                if (SelectedDirectory.FullName.Contains((SelectedNode.UserData as SharedNetwork.SharedComputerInfo).ComputerName)
                                    && SelectedDirectory.Parent == null)
                                    nodeSearched = SelectedNode;
                            }
                        }

                        if (nodeSearched == null)
                        {
                            // Directories use the same three cases as catalog folders, with a
                            // drive node compared through its root directory.
                            if (dirNode != null && CompareStrings(dirNode.FullName, SelectedDirectory.FullName))
                            {
                                SelectFoundNode(SelectedNode, SelectedNode.Parent);
                                return;
                            }
                            else if (dirNode != null && SelectedDirectory.Parent != null && CompareStrings(dirNode.FullName, SelectedDirectory.Parent.FullName))
                                nodeSearched = SelectedNode;
                            else
                                nodeSearched = FillAndExpandParentFolders(SelectedDirectory);
                        }
                        if (nodeSearched != null)
                        {
                            ITreeNode searchedChild = GetNodeFromUserData(nodeSearched, this.SelectedDirectory, false);
                            SelectFoundNode(searchedChild, nodeSearched);
                        }
                    }
                    else if (selectedFolder is SharedNetwork.SharedComputerInfo)
                    {
                        // A network computer is reselected when the selected node already holds a
                        // computer of the same name. Otherwise the My Network node is filled and
                        // the computer is looked up among its children.
                        SharedNetwork.SharedComputerInfo hInfo = selectedFolder as SharedNetwork.SharedComputerInfo;
                        if (this.SelectedNode != null && this.SelectedNode.UserData is SharedNetwork.SharedComputerInfo
                            && CompareStrings(hInfo.ComputerName, (this.SelectedNode.UserData as SharedNetwork.SharedComputerInfo).ComputerName))
                        {
                            SelectFoundNode(SelectedNode, SelectedNode.Parent);
                            return;
                        }
                        else
                        {
                            ITreeNode nodeSearched = FillAndExpandParentFolders(hInfo);
                            if (nodeSearched != null)
                            {
                                ITreeNode searchedChild = GetNodeFromUserData(nodeSearched, hInfo);
                                SelectFoundNode(searchedChild, nodeSearched);
                            }
                        }
                    }
                    else if ((selectedFolder as String) == MY_COMPUTER)
                        ldbLocations.GetNode(btnMyComp.Text).Selected = true;
                    else if ((selectedFolder as String) == MY_NETWORK)
                        ldbLocations.GetNode(btnMyNet.Text).Selected = true;
                }
                else if (bFileSystemOnly == false)
                    ldbLocations.GetNode(GlobalFolderLocalizedName).Selected = true;
                else
                    ldbLocations.GetNode(Strings.UIOpenSave_MyDesktop).Selected = true;
            }
            catch (Exception)
            {
            }
            finally
            {
                // Errors during the search are swallowed and leave the tree as far as it got;
                // layout resumes here in every case.
                this.lvbTreeLocations.ResumeLayout();
            }
        }

        /// <summary>
        /// When treeview is spanned (like in Windows Explorer)
        /// </summary>
        private void SelectFoundNode(ITreeNode nodeToSelect, ITreeNode parentNode)
        {
            // Every selected node is deselected first, so only the found node or its parent ends
            // up selected.
            foreach (ITreeNode itn in this.ldbLocations.GetSelection())
            {
                if (itn.Selected)
                    itn.Selected = false;
            }

            if (nodeToSelect != null)
            {
                // The found node's children are reloaded before it is opened, so it shows its
                // current subfolders. selectedNode records the node for later calls.
                FillTreeNode(nodeToSelect, true);
                this.selectedNode = nodeToSelect;
                nodeToSelect.Opened = true;
                if (nodeToSelect.Selected == false)
                    nodeToSelect.Selected = true;
            }
            else
            {
                // When the child was not found, the parent is selected instead, so the tree still
                // points at the nearest known level.
                if (parentNode.Selected == false)
                    parentNode.Selected = true;
                this.selectedNode = parentNode;
            }
            this.ldbLocations.EnsureSelectionVisible();
        }

        /// <summary>
        /// Fill and show ascendents of given directory
        /// </summary>
        /// <param name="dir">Item to search</param>
        /// <returns>Selected node from treeview node collection </returns>
        private ITreeNode FillAndExpandParentFolders(DirectoryInfo dir)
        {
            try
            {
                ITreeNode parentNode = null;
                // UNC paths are walked from the My Network node: computer, then share, then each
                // folder below. Local paths are walked from My Documents, the desktop or My
                // Computer.
                if (dir.FullName.StartsWith(@"\\"))
                {
                    SharedNetwork.SharedComputerInfo sharedComputer = null;
                    List<DirectoryInfo> netFolders = null;
                    // GetComputerAndParentDirs supplies the computer and the chain of folders to
                    // walk; a false result ends the search with null.
                    if (this.GetComputerAndParentDirs(dir, out sharedComputer, ref netFolders) == false)
                        return null;
                    parentNode = FillAndExpandParentFolders(sharedComputer);
                    if (parentNode == null)
                        return null;
                    ITreeNode compDirNode = GetNodeFromUserData(parentNode, sharedComputer);
                    FillTreeNode(compDirNode, true);
                    compDirNode.Opened = true;
                    ITreeNode ascendants = null;
                    bool bIsNetFolder = true;
                    // The directory itself is skipped, because the caller looks it up among the
                    // returned node's children. The first folder is searched among the computer
                    // node's shares and each later one among the children of the previous match,
                    // so netFolders must run from the share downward.
                    foreach (DirectoryInfo netFolder in netFolders)
                    {
                        if (CompareStrings(netFolder.FullName, dir.FullName, true) == false)
                        {
                            if (bIsNetFolder)
                            {
                                bIsNetFolder = false;
                                foreach (ITreeNode itn in compDirNode.GetChilds(false))
                                {
                                    if (CompareStrings((itn.UserData as DirectoryInfo).FullName, netFolder.FullName, true))
                                    {
                                        ascendants = itn;
                                        break;
                                    }
                                }
                            }
                            else
                            {
                                foreach (ITreeNode itn in parentNode.GetChilds(false))
                                {
                                    if (CompareStrings((itn.UserData as DirectoryInfo).FullName, netFolder.FullName, true))
                                    {
                                        ascendants = itn;
                                        break;
                                    }
                                }
                            }

                            // A matched folder is filled, opened and becomes the new parent. An
                            // unmatched folder leaves parentNode where it was.
                            if (ascendants != null)
                            {
                                FillTreeNode(ascendants, true);
                                ascendants.Opened = true;
                                parentNode = ascendants;
                                ascendants = null;
                            }
                        }
                    }
                    // Returns the deepest opened node, whose children should contain dir.
                    return parentNode;
                }
                else
                {
                    LinkedList<DirectoryInfo> dirAscendants = new LinkedList<DirectoryInfo>();
                    DirectoryInfo root = dir.Root;
                    // A local directory is anchored at My Documents first, then the desktop, then
                    // its drive root. For dir C:\Work\Docs\A\B with documents at C:\Work\Docs, the
                    // ascendants are [A]. The My Docs node is refilled and opened, A is found and
                    // opened, and A is returned so the caller can find B.
                    if (ContainsSubPath(dir.FullName, documentsFolder.FullName, true))
                    {
                        GetAscendants(ref dirAscendants, dir, documentsFolder.FullName);
                        parentNode = ldbLocations.GetNode(btnMyDocs.Text);
                        FillTreeNode(parentNode, true);
                        parentNode.Opened = true;
                        NavigateFromRootToParent(ref parentNode, ref dirAscendants, false);
                    }
                    else if (ContainsSubPath(dir.FullName, desktopFolder.FullName, true))
                    {
                        // The desktop node is used as it stands, since its subfolders were added
                        // when the tree was built.
                        GetAscendants(ref dirAscendants, dir, desktopFolder.FullName);
                        parentNode = ldbLocations.GetNode(Strings.UIOpenSave_MyDesktop);
                        NavigateFromRootToParent(ref parentNode, ref dirAscendants, false);
                    }
                    else
                    {
                        // For any other path the drive root is appended last, so the walk starts
                        // at the drive. For D:\X\Y the list is [D:\X, D:\]: the drive node is
                        // found under My Computer, X is found under it, and X is returned.
                        GetAscendants(ref dirAscendants, dir, root.FullName);
                        dirAscendants.AddLast(root);
                        parentNode = ldbLocations.GetNode(btnMyComp.Text);
                        NavigateFromRootToParent(ref parentNode, ref dirAscendants, true);
                    }
                    return parentNode;
                }
            }
            catch (Exception)
            {
                // Any exception during the walk yields null, and the caller then selects nothing.
                return null;
            }
        }

        /// <summary>
        /// Fill and show ascendents of given folder
        /// </summary>
        /// <param name="folder">Item to search</param>
        /// <returns>Selected node from treeview node collection </returns>        
        private ITreeNode FillAndExpandParentFolders(IFolder folder)
        {
            try
            {
                // The folder's ancestors are collected nearest first and walked from the outermost
                // down. The walk starts at the tree's first visible node, which is opened
                // beforehand.
                LinkedList<IFolder> folderAscendants = new LinkedList<IFolder>();
                GetAscendants(ref folderAscendants, folder);
                ITreeNode parentNode = ldbLocations.GetFirstVisibleNode();
                parentNode.Opened = true;
                NavigateFromRootToParent(ref parentNode, ref folderAscendants, false);
                return parentNode;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Fill and show components from network
        /// </summary>
        /// <param name="comp">Item to search</param>
        /// <returns>Selected node from treeview node collection </returns>
        private ITreeNode FillAndExpandParentFolders(SharedNetwork.SharedComputerInfo comp)
        {
            try
            {
                // Finds the My Network node by comparing each recorded node's text with the My
                // Network button text. The node is filled and opened only while it is still
                // closed, so an expanded node keeps its children. Null is returned when no node
                // matches or an error occurs.
                ITreeNode foundMyNetwork = null;
                foreach (object itn in this.mainTreeItemsList)
                {
                    foundMyNetwork = itn as ITreeNode;
                    if (CompareStrings(foundMyNetwork.Text, btnMyNet.Text))
                    {
                        if (foundMyNetwork.Opened == false)
                        {
                            FillTreeNode(foundMyNetwork, true);
                            foundMyNetwork.Opened = true;
                        }
                        return foundMyNetwork;
                    }
                }
                return null;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Find all ascendents for given directory
        /// </summary>
        /// <param name="ascendants">List of ascendents excluding given directory item</param>
        /// <param name="dir">Given directory</param>
        private void GetAscendants(ref LinkedList<DirectoryInfo> ascendants, DirectoryInfo dir, string rootName)
        {
            // A directory with no Parent, such as a drive root, has no ascendants. Otherwise
            // parents are added nearest first and the walk stops before rootName, so neither dir
            // nor the root enters the list. When dir is itself the root, the list stays empty.
            DirectoryInfo di = dir.Parent;
            if (di == null) return;

            if (CompareStrings(dir.FullName, rootName, true) == false)
            {
                while (di != null && CompareStrings(di.FullName, rootName, true) == false)
                {
                    ascendants.AddLast(di);
                    di = di.Parent;
                }
            }
        }

        /// <summary>
        /// Find all ascendents for given folder
        /// </summary>
        /// <param name="ascendants">List of ascendents excluding given folder item</param>
        /// <param name="folder">Given folder</param>
        private void GetAscendants(ref LinkedList<IFolder> ascendants, IFolder folder)
        {
            // Parents are added nearest first and the walk stops before the report catalog, so the
            // catalog never enters the list. For Q1 inside Sales inside Global, the list is
            // [Sales, Global].
            IFolder currentFolder = folder.Parent;
            while (currentFolder != null)
            {
                ascendants.AddLast(currentFolder);
                currentFolder = (currentFolder.Parent is IReportCatalog) ? null : currentFolder.Parent;
            }
        }

        /// <summary>
        /// Fill and expande treeview structure, when spanning it (like Windows Explorer)
        /// </summary>
        /// <param name="parentNode">Starting node</param>
        /// <param name="ascendants">The ascendants of the searched node</param>
        private void NavigateFromRootToParent(ref ITreeNode parentNode, ref LinkedList<DirectoryInfo> ascendants, bool bIsDriveInfo)
        {
            // Entries are consumed from the end, outermost first, and each is looked up among the
            // children of the node found for the previous one. The drive flag is passed as true
            // only on the first lookup, while the count still equals its starting value; every
            // later lookup passes false.
            int iLastCount = ascendants.Count;
            while (ascendants.Count > 0)
            {
                DirectoryInfo searchInfo = ascendants.Last.Value;
                parentNode = GetNodeFromUserData(parentNode, searchInfo, (bIsDriveInfo)?((iLastCount == ascendants.Count) ? true : false):false);
                // If a level is not found, parentNode is left null through the ref and the walk
                // stops; callers treat that as not found.
                if (parentNode == null)
                    break;
                // A node is filled only when it has no children yet, so levels already loaded are
                // opened without rereading them.
                if (parentNode.HasChildren == false)
                    FillTreeNode(parentNode, true);
                parentNode.Opened = true;
                ascendants.RemoveLast();
            }
        }

        #endregion
    }
}
