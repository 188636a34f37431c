/*
 * Connects the dialog's toolbar buttons, context-menu items, list and combo box to navigation and
 * selection handlers, and exposes what the user chose. ShowLocation, GoUp, ActivateItem and GoBack
 * all navigate through FolderChanged. GoBack pops the previousFolders history and passes false
 * where the others pass true. Choosing an item ends in OpenOrSave, which fills SelectedReport or
 * FileName and closes the dialog with OK. In the save dialog, bAlreadySaving blocks a second save.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.Forms
{
    /// <summary>The handlers of the dialog's buttons, list and menus, and what it hands back.</summary>
    public partial class OpenSaveAsDialog
    {
        /// <summary>The report chosen in the repository (open dialog); null where a file was chosen.</summary>
        public IReport SelectedReport { get; private set; }

        /// <summary>The full path of the file chosen on disk (open dialog), or of the file to save.</summary>
        public string FileName { get; private set; }

        /// <summary>The name the report is saved under (save dialog).</summary>
        public string ReportName
        {
            // Read live from the combo box, so it holds whatever was typed or copied in by
            // ItemSelected or ActivateItem.
            get { return cbName.Text; }
        }

        /// <summary>The description typed for the report (save dialog).</summary>
        public string ReportDescription
        {
            get { return tbDescription.Text; }
        }

        /// <summary>Joins the handlers to the controls that InitializeComponent made.</summary>
        private void JoinHandlers()
        {
            // ShowLocation ignores a null folder, so a button whose location is not set does
            // nothing when clicked.
            btnGlobal.Click += delegate { ShowLocation(ExploreLocation.GlobalFolder, globalFolder, btnGlobal); };
            btnLocal.Click += delegate { ShowLocation(ExploreLocation.LocalFolder, localFolder, btnLocal); };
            btnTemplates.Click += delegate { ShowLocation(ExploreLocation.TemplatesFolder, templatesFolder, btnTemplates); };
            btnMyDocs.Click += delegate { ShowLocation(ExploreLocation.MyDocuments, documentsFolder, btnMyDocs); };
            btnMyComp.Click += delegate { ShowLocation(ExploreLocation.MyComputer, MY_COMPUTER, btnMyComp); };
            btnMyNet.Click += delegate { ShowLocation(ExploreLocation.MyNetwork, MY_NETWORK, btnMyNet); };
            // The Back toolbar button and the Back context-menu item share GoBack, so both keep
            // the same history.
            ddbtnBack.ButtonClick += delegate { GoBack(); };
            cmiBack.Click += delegate { GoBack(); };
            btnLevelUp.Click += delegate { GoUp(); };
            btnRefresh.Click += delegate { RefreshDialog(); };
            cmiRefresh.Click += delegate { RefreshDialog(); };
            btnNewFolder.Click += delegate { NewFolder(); };
            cmiNewFolder.Click += delegate { NewFolder(); };
            btnDelete.Click += delegate { DeleteSelected(); };
            cmiDelete.Click += delegate { DeleteSelected(); };
            btnOpenSave.Click += delegate { OpenOrSave(); };
            lvReports.ItemActivate += delegate { ActivateItem(SelectedItem); };
            lvReports.SelectedIndexChanged += delegate { ItemSelected(SelectedItem); };
            lvReports.ColumnClick += (s, e) => SortOutReportView(e.Column, true);
            // The list is refilled with the new type filter only while a folder is shown.
            cbType.SelectedIndexChanged += delegate { if (selectedFolder != null) FillReportView(selectedFolder); };
            ToolStripMenuItem[] views = { ddbtnViewLargeIcons, ddbtnViewDetails, ddbtnViewSmallIcons, ddbtnViewList, ddbtnViewTile };
            ToolStripMenuItem[] menuViews = { cmiLargeIcons, cmiDetails, cmiSmallIcons, cmiList, cmiTile };
            for (int i = 0; i < views.Length; i++)
            {
                // Copies i into a local so that each handler keeps its own index. A for-loop
                // variable is shared by all closures, so without the copy every handler would see
                // 5.
                int viewType = i;
                // The array position is passed as the view type. The order of both arrays must
                // therefore match the order ChangeViewType's cases expect: large icons, details,
                // small icons, list, tile.
                views[i].Click += delegate { ChangeViewType(viewType, true); UpdateColumnsInView(); };
                menuViews[i].Click += delegate { ChangeViewType(viewType, true); UpdateColumnsInView(); };
            }
            cmiAppearSmall.Click += delegate { appearanceType = AppearanceType.SmallIcons; OnChangedAppearance(); };
            cmiAppearLarge.Click += delegate { appearanceType = AppearanceType.LargeIcons; OnChangedAppearance(); };
            cmiAppearTree.Click += delegate { appearanceType = AppearanceType.Tree; OnChangedAppearance(); };
        }

        private void ShowLocation(ExploreLocation location, object folder, ToolStripButton button)
        {
            // A null folder means this location is unavailable. The buttons and current location
            // stay as they were.
            if (folder == null)
                return;
            UncheckLocationButtons();
            button.Checked = true;
            exploreLocation = location;
            FolderChanged(folder, true);
        }

        private void GoBack()
        {
            // With an empty history the Back action does nothing.
            if (previousFolders.Count == 0)
                return;
            // The most recent entry is removed before navigating, and the drop-down list is
            // refreshed so it no longer offers that entry.
            object previous = previousFolders.Last.Value;
            previousFolders.RemoveLast();
            UpdateBackBtnList();
            FolderChanged(previous, false);
        }

        /// <summary>Shows the parent: of a repository folder, of a directory, or My Computer above a drive.</summary>
        private void GoUp()
        {
            // Repository folders are checked first. At a repository root, where Parent is null,
            // nothing happens.
            if (SelectedFolder != null)
            {
                if (SelectedFolder.Parent != null)
                    FolderChanged(SelectedFolder.Parent, true);
            }
            else if (SelectedDirectory != null)
            {
                // A root directory has no parent. A UNC root such as \\server\share goes up to My
                // Network, and a drive such as C:\ goes up to My Computer.
                if (SelectedDirectory.Parent != null)
                    FolderChanged(SelectedDirectory.Parent, true);
                else
                    FolderChanged(SelectedDirectory.FullName.StartsWith(@"\\") ? (object)MY_NETWORK : MY_COMPUTER, true);
            }
            else if (selectedFolder is SharedNetwork.SharedComputerInfo)
            {
                // From a shared computer, the level above is the network view.
                FolderChanged(MY_NETWORK, true);
            }
        }

        /// <summary>A new directory in the directory shown, named as the next free "New folder (n)".</summary>
        private void NewFolder()
        {
            DirectoryInfo parent = SelectedDirectory;
            if (parent == null)
                return;
            string name = Resources.Strings.UIOpenSave_NewFolder;
            // Tries the plain name first, then "(2)", "(3)" and so on. If "New folder" and "New
            // folder (2)" both exist, "New folder (3)" is created.
            for (int i = 2; Directory.Exists(Path.Combine(parent.FullName, name)); i++)
                name = Resources.Strings.UIOpenSave_NewFolder + " (" + i + ")";
            parent.CreateSubdirectory(name);
            // Refills the list so the new directory appears.
            FillReportView(parent);
        }

        /// <summary>Deletes the selected file or (empty) directory on disk.</summary>
        private void DeleteSelected()
        {
            ListViewItem item = SelectedItem;
            if (item == null)
                return;
            try
            {
                // Only files and directories are deleted. Reports, repository folders and
                // shortcuts return without a refresh. DirectoryInfo.Delete() without the recursive
                // flag throws an IOException on a non-empty directory, which lands in the catch
                // below.
                if (item.Tag is FileInfo)
                    ((FileInfo)item.Tag).Delete();
                else if (item.Tag is DirectoryInfo)
                    ((DirectoryInfo)item.Tag).Delete();
                else
                    return;
            }
            catch (IOException ex)
            {
                // The error is reported through the application context when one exists. The list
                // is not refilled after a failure.
                if (appContext != null)
                    appContext.Messages.Error(ex);
                return;
            }
            FillReportView(selectedFolder);
        }

        /// <summary>A folder-like item is opened; a report or file is taken as the choice.</summary>
        private void ActivateItem(ListViewItem item)
        {
            if (item == null)
                return;
            object tag = item.Tag;
            // A shortcut is opened as a directory at its resolved target path.
            ShortcutInfo shortcut = tag as ShortcutInfo;
            if (shortcut != null)
                tag = new DirectoryInfo(shortcut.TargetPath);
            if (tag is IFolder || tag is DirectoryInfo || tag is DriveInfo || tag is SharedNetwork.SharedComputerInfo)
            {
                FolderChanged(tag, true);
            }
            else if (tag is IReport || tag is FileInfo)
            {
                // The name is set first because OpenOrSave looks up the item by the combo box
                // text.
                cbName.Text = item.Text;
                OpenOrSave();
            }
        }

        private void ItemSelected(ListViewItem item)
        {
            // Selecting a folder-like item leaves the name and description untouched. The button
            // states are updated for every selection, including none.
            if (item != null && (item.Tag is IReport || item.Tag is FileInfo))
            {
                cbName.Text = item.Text;
                IReport report = item.Tag as IReport;
                tbDescription.Text = report != null ? report.Description : string.Empty;
            }
            UpdateButtonStates();
        }

        /// <summary>
        /// Open: the report or file of the typed name must be listed; save: the name must be valid
        /// (and the folder writable). Either closes the dialog with OK.
        /// </summary>
        private void OpenOrSave()
        {
            if (IsSavingDialog)
            {
                // The flag is set before DialogResult is assigned, so a repeated click or Enter is
                // ignored while the dialog closes.
                if (bAlreadySaving || !CheckSaveErrorProvider())
                    return;
                bAlreadySaving = true;
                // FileName stays null when a repository folder is shown rather than a disk
                // directory.
                FileName = SelectedDirectory != null ? Path.Combine(SelectedDirectory.FullName, cbName.Text) : null;
                DialogResult = DialogResult.OK;
                return;
            }
            // Folder-like items are skipped, and the match ignores case. If two reports or files
            // share a name, the first one listed wins.
            ListViewItem found = lvReports.Items.Cast<ListViewItem>().FirstOrDefault(i =>
                (i.Tag is IReport || i.Tag is FileInfo) && string.Equals(i.Text, cbName.Text, StringComparison.CurrentCultureIgnoreCase));
            // found is dereferenced after this check, so the check must return false whenever
            // found is null.
            if (!CheckOpenErrorProvider(found != null))
                return;
            // Exactly one of the two results is set: a report leaves FileName null, and a file
            // leaves SelectedReport null.
            SelectedReport = found.Tag as IReport;
            FileName = found.Tag is FileInfo ? ((FileInfo)found.Tag).FullName : null;
            DialogResult = DialogResult.OK;
        }
    }
}
