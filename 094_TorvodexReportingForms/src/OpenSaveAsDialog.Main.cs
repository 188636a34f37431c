/*
 * Runs a dialog for opening or saving reports, whether they sit in catalog folders or on disk,
 * drives and network computers. The constructor opens a per-user registry key, builds the controls
 * and loads the main folders. It then fills the fields for either opening or saving and restores
 * the last location. The current location is a loosely typed object (a catalog folder, a
 * directory, a drive or a computer) that typed properties cast on demand. FolderChanged is the
 * single step that moves between locations: it records history, refills the list, stores the
 * location in the registry and refreshes the path box, columns and buttons. Helpers build list
 * items for drives and computers, filter files by the chosen type and resolve locations to tree
 * nodes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Forms.Resources;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.Forms
{
    /// <summary>
    /// Opens or saves a report in the repository folders (global, local, templates) or on disk
    /// (desktop, documents, drives, network shares). The state the other parts of the class use.
    /// </summary>
    public partial class OpenSaveAsDialog : Form
    {
        internal const int STACK_SIZE = 10;
        private const string MY_COMPUTER = "MY_COMPUTER";
        private const string MY_NETWORK = "MY_NETWORK";
        private const bool REPOSITORY_SECURITY_CHECK = true;
        /// <summary>
        /// Registry value names under the dialog's key: the kind of location last shown, and its
        /// folder ID or directory path.
        /// </summary>
        private const string selectedLocation = "SelectedLocation";
        private const string selectedFolderUID = "SelectedFolderUID";

        /// <summary>
        /// The values run 0 to 4 in the same order as the view menu items in CheckViewButtonIcon,
        /// so an iViewType value indexes that array directly.
        /// </summary>
        private enum ViewType
        {
            IconsLarge = 0,
            Details = 1,
            IconsSmall = 2,
            List = 3,
            Tile = 4
        }

        private readonly IApplicationContext appContext;
        private readonly IReportCatalog reportCatalog;
        private readonly ReportType reportType;
        /// <summary>
        /// True when fileSystemOnly was asked for or no catalog was given, so the catalog buttons
        /// are hidden without a catalog.
        /// </summary>
        private readonly bool bFileSystemOnly;
        private readonly bool isSavingDialog;
        private readonly RegistryKey rkGeneral;

        private IFolder globalFolder;
        private IFolder localFolder;
        private IFolder templatesFolder;
        private DirectoryInfo documentsFolder;
        private DirectoryInfo desktopFolder;
        /// <summary>
        /// Holds an IFolder, DirectoryInfo, DriveInfo or computer object; SelectedFolder and
        /// SelectedDirectory cast it, and a computer yields null from both.
        /// </summary>
        private object selectedFolder;
        private ITreeNode selectedNode;
        private ExploreLocation exploreLocation = ExploreLocation.Unknown;
        private AppearanceType appearanceType = AppearanceType.LargeIcons;
        /// <summary>
        /// Typed as object because it can hold any of the location kinds that selectedFolder holds.
        /// </summary>
        private readonly LinkedList<object> previousFolders = new LinkedList<object>();
        /// <summary>
        /// Drive and computer items are kept here as well as in the list view, so they stay
        /// reachable after the view is refilled.
        /// </summary>
        private readonly List<ListViewItem> listMyComputer = new List<ListViewItem>();
        private readonly List<ListViewItem> listMyNetwork = new List<ListViewItem>();
        private readonly ArrayList mainTreeItemsList = new ArrayList();
        private ArrayList finalTreeList;
        private int iViewType = (int)ViewType.IconsLarge;
        /// <summary>
        /// Starts at -1, which matches no real column, so the first toggled sort never reverses the
        /// order.
        /// </summary>
        private int lastColumnIndexSort = -1;
        private System.Windows.Forms.SortOrder lastSortingOrder = System.Windows.Forms.SortOrder.Ascending;
        private int splitterLoc = 109;
        private readonly int[] columnsRealWidth = new int[] { 200, 120, 160, 240 };
        private bool bSupportXL2k7Formats = true;
        private bool bAlreadySaving;
        private bool _checkSpecialCharacters = true;

        /// <summary>
        /// Each array holds one image-list index and is read only at [0].
        /// </summary>
        private readonly int[] repositoryIconList = { 0 };
        private readonly int[] globalIconList = { 1 };
        private readonly int[] localIconList = { 2 };
        private readonly int[] templatesIconList = { 3 };
        private readonly int[] desktopIconList = { 4 };
        private readonly int[] myDocsIconList = { 5 };
        private readonly int[] myCompIconList = { 6 };
        private readonly int[] myNetIconList = { 7 };
        private readonly int[] folderIconList = { 8 };
        private readonly int[] dvdIconList = { 9 };
        private readonly int[] hddIconList = { 10 };
        private readonly int[] lanIconListOnline = { 11 };
        private readonly int[] flashIconList = { 12 };

        /// <summary>
        /// A dialog over the catalog's folders (or, with fileSystemOnly, the disk alone); isSaving
        /// makes it a Save-As dialog for a report of the given type.
        /// </summary>
        public OpenSaveAsDialog(IApplicationContext appContext, IReportCatalog reportCatalog, ReportType reportType, bool isSaving, bool fileSystemOnly)
        {
            this.appContext = appContext;
            this.reportCatalog = reportCatalog;
            this.reportType = reportType;
            this.isSavingDialog = isSaving;
            // A null catalog forces disk-only browsing whatever fileSystemOnly says.
            this.bFileSystemOnly = fileSystemOnly || reportCatalog == null;
            string root = appContext != null && appContext.ApplicationInfo != null ? appContext.ApplicationInfo.RegistryRoot : @"Software\Torvodex";
            // CreateSubKey opens the key or creates it, so the SetValue calls in FolderChanged
            // always have a key to write to.
            rkGeneral = Registry.CurrentUser.CreateSubKey(root + @"\OpenSaveAsDialog");
            GlobalFolderLocalizedName = Strings.UIOpenSave_FolderType_GlobalF;
            LocalFolderLocalizedName = Strings.UIOpenSave_FolderType_LocalF;
            TemplateFolderLocalizedName = Strings.UIOpenSave_FolderType_TemplatesF;

            // The designer controls must exist before their text or document is set below, so
            // InitializeComponent runs first.
            InitializeComponent();
            JoinHandlers();
            btnOpenSave.Text = isSaving ? Strings.UIOpenSave_Save : Strings.UIOpenSave_Open;
            btnCancel.Text = Strings.Common_Cancel;
            ldbLocations = new ListDocTree();
            lvbTreeLocations.UsedDocument = ldbLocations;

            GetMainFolders();
            LoadLocalizedNames();
            if (isSaving)
            {
                FillSaveAsFormFields(reportType);
            }
            else
            {
                FillOpenFormFields();
            }
            // Runs after the open or save fields are filled, so the type box has a selection
            // before any list is built and filtered.
            UpdateFormToLastLocation(null);
            UpdateColumnsInView();
            UpdateButtonStates();
        }

        public string GlobalFolderLocalizedName { get; set; }
        public string LocalFolderLocalizedName { get; set; }
        public string TemplateFolderLocalizedName { get; set; }

        private bool IsSavingDialog
        {
            get { return isSavingDialog; }
        }

        /// <summary>The repository folder shown, or null where a directory (or other location) is shown.</summary>
        public IFolder SelectedFolder
        {
            get { return selectedFolder as IFolder; }
        }

        /// <summary>The directory shown (a drive's root for a drive), or null.</summary>
        public DirectoryInfo SelectedDirectory
        {
            get
            {
                if (selectedFolder is DirectoryInfo)
                    return (DirectoryInfo)selectedFolder;
                // A drive is presented through its root, for example D:\, so a chosen drive can be
                // used like a directory.
                if (selectedFolder is DriveInfo)
                    return ((DriveInfo)selectedFolder).RootDirectory;
                return null;
            }
        }

        private ITreeNode SelectedNode
        {
            get { return selectedNode; }
        }

        private ListViewItem SelectedItem
        {
            // Only the first selected item counts; null when nothing is selected.
            get { return lvReports.SelectedItems.Count > 0 ? lvReports.SelectedItems[0] : null; }
        }

        /// <summary>Shows a location: fills the list, remembers the previous one (when asked) and the registry value.</summary>
        private void FolderChanged(object newFolder, bool addToHistory)
        {
            if (addToHistory)
            {
                // Runs before selectedFolder is overwritten, so the history receives the location
                // being left.
                FillPreviousFolders(selectedFolder, newFolder);
            }
            selectedFolder = newFolder;
            FillReportView(newFolder);
            if (SelectedFolder != null)
            {
                // A catalog folder is stored by ID and a directory or drive by full path, so
                // either can be found again; a computer location stores nothing.
                rkGeneral.SetValue(selectedLocation, (int)exploreLocation);
                rkGeneral.SetValue(selectedFolderUID, SelectedFolder.ID.ToString());
            }
            else if (SelectedDirectory != null)
            {
                rkGeneral.SetValue(selectedLocation, (int)exploreLocation);
                rkGeneral.SetValue(selectedFolderUID, SelectedDirectory.FullName);
            }
            // Catalog folders show their UniquePath, directories and drives their full path, and
            // anything else clears the box.
            tbLocationPath.Text = SelectedFolder != null ? SelectedFolder.UniquePath : SelectedDirectory != null ? SelectedDirectory.FullName : string.Empty;
            UpdateColumnsInView();
            UpdateButtonStates();
        }

        private void DisableAppropriateButtons()
        {
            btnLevelUp.Enabled = false;
            btnNewFolder.Enabled = false;
            cmiNewFolder.Enabled = false;
            btnDelete.Enabled = false;
            cmiDelete.Enabled = false;
            btnOpenSave.Enabled = false;
        }

        private string GetFormCaption(ReportType type)
        {
            return Strings.SaveReportAs;
        }

        private string GetDefaultReportName(ReportType type)
        {
            return Strings.NewReportName;
        }

        /// <summary>The save dialog offers the one file type of the report being saved.</summary>
        private void fillReportType(ReportType type)
        {
            cbType.Items.Clear();
            switch (type)
            {
                case ReportType.AdHocReport:
                    cbType.Items.Add(Strings.UIOpenSave_ReportType_AdHoc + "(*.xml)");
                    break;
                case ReportType.Template:
                    // With bSupportXL2k7Formats true (the default) a template offers "(*.xltx)",
                    // otherwise "(*.xlt)"; the bracketed part is what
                    // FilterFilesBycbTypeAndExtensionSelection parses.
                    cbType.Items.Add(Strings.UIOpenSave_ReportType_Templates + (bSupportXL2k7Formats ? "(*.xltx)" : "(*.xlt)"));
                    break;
                default:
                    cbType.Items.Add(Strings.UIOpenSave_ReportType_Formula + (bSupportXL2k7Formats ? "(*.xlsx)" : "(*.xls)"));
                    break;
            }
            // Selects the single entry just added, so the filter always has a type to read.
            cbType.SelectedIndex = 0;
        }

        /// <summary>The name without the characters a file or report name may not hold.</summary>
        private static string ValidateName(string name)
        {
            // Joins the platform's invalid file-name characters with path and wildcard separators,
            // so the result also suits catalog names.
            char[] invalid = Path.GetInvalidFileNameChars().Concat(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }).ToArray();
            // Drops the listed characters and control characters rather than rejecting the name.
            // For example, "Q1/Q2: Sales?" becomes "Q1Q2 Sales". A null name throws from LINQ.
            return new string(name.Where(c => Array.IndexOf(invalid, c) < 0 && !char.IsControl(c)).ToArray());
        }

        private bool CompareStrings(string s1, string s2)
        {
            return CompareStrings(s1, s2, false);
        }

        /// <summary>A mapped network drive: its drive name and the share it stands for.</summary>
        private sealed class MappedLocation
        {
            public MappedLocation(string drive, string share)
            {
                Drive = drive;
                Share = share;
            }

            public string Drive { get; private set; }
            public string Share { get; private set; }
        }

        /// <summary>The mapped network drives by drive name (the list view and the tree both read them).</summary>
        private sealed class MappedLocations : Dictionary<string, string>
        {
            /// <summary>
            /// Lets a MappedLocations be passed wherever MappedLocation[] is expected, as AddDrive
            /// takes, with one entry per dictionary pair.
            /// </summary>
            public static implicit operator MappedLocation[](MappedLocations locations)
            {
                return locations.Select(p => new MappedLocation(p.Key, p.Value)).ToArray();
            }
        }

        private MappedLocations GetMappedLocations()
        {
            MappedLocations locations = new MappedLocations();
            foreach (DriveInfo drive in DriveInfo.GetDrives())
            {
                if (drive.DriveType == DriveType.Network)
                {
                    // Each network drive maps to its own name, for example "Z:\" to "Z:\", so
                    // AddDrive labels it with that name.
                    locations[drive.Name] = drive.Name;
                }
            }
            return locations;
        }

        private void AddDrive(DriveInfo drive, MappedLocation[] mapped)
        {
            // A drive found in the mapped set is labelled with its share text; any other drive is
            // labelled with its drive name.
            MappedLocation location = mapped.FirstOrDefault(m => m.Drive == drive.Name);
            ListViewItem item = lvReports.Items.Add(location != null ? location.Share : drive.Name, GetImageIndexForLocation(drive, false));
            item.Tag = drive;
            item.Name = drive.Name;
            string label = string.Empty;
            string free = string.Empty;
            try
            {
                // An unready drive, such as an empty DVD drive, leaves the label and free space
                // blank, and an IOException while reading them is swallowed. If the free-space
                // read fails, the label already read is kept.
                if (drive.IsReady)
                {
                    label = drive.VolumeLabel;
                    // Integer division gives whole megabytes: 5,368,709,120 free bytes / 1,048,576
                    // = 5120, shown as "5120 MB".
                    free = (drive.AvailableFreeSpace / (1024 * 1024)).ToString() + " MB";
                }
            }
            catch (IOException)
            {
            }
            // The sub-item tags number the columns 1 to 3 after the name.
            item.SubItems.Add(drive.DriveType.ToString()).Tag = 1;
            item.SubItems.Add(label).Tag = 2;
            item.SubItems.Add(free).Tag = 3;
            listMyComputer.Add(item);
        }

        private void AddNetworkComp(SharedNetwork.SharedComputerInfo computer)
        {
            // Every computer gets the online network icon; no online check is made here.
            ListViewItem item = lvReports.Items.Add(computer.ComputerName, lanIconListOnline[0]);
            item.Tag = computer;
            item.Name = computer.ComputerName;
            item.SubItems.Add(computer.Type).Tag = 1;
            item.SubItems.Add(computer.HostEntry.HostName).Tag = 2;
            item.SubItems.Add(computer.Comment).Tag = 3;
            listMyNetwork.Add(item);
        }

        private int GetIconIndexFromFileInfo(FileInfo file, ref string type)
        {
            // The type text is the extension without its dot, in capitals; for example, ".xlsx"
            // gives "XLSX".
            type = file.Extension.TrimStart('.').ToUpperInvariant();
            return GetIconIndexFromExtension(file.Extension);
        }

        private int GetIconIndexFromIReport(IReport report, ref string type)
        {
            type = report.GetType().Name;
            return 34;
        }

        /// <summary>Whether a file matches the type chosen in the type box (its extensions in brackets).</summary>
        private bool FilterFilesBycbTypeAndExtensionSelection(FileInfo file)
        {
            string selected = cbType.SelectedItem as string;
            if (string.IsNullOrEmpty(selected))
            {
                return true;
            }
            // LastIndexOf finds the final bracket, so brackets inside a localized type name do not
            // break the parse.
            int open = selected.LastIndexOf('(');
            if (open < 0)
            {
                return true;
            }
            // "Ad hoc(*.xml)" yields the pattern "*.xml", which TrimStart('*') turns into ".xml"
            // for comparison with the file's extension regardless of case. Commas allow several
            // patterns, and a "*.*" pattern accepts every file.
            string[] patterns = selected.Substring(open + 1).TrimEnd(')').Split(',');
            string extension = file.Extension.ToLowerInvariant();
            return patterns.Any(p => p == "*.*" || string.Equals(p.Trim().TrimStart('*'), extension, StringComparison.OrdinalIgnoreCase))
                || string.Equals(extension, ".lnk", StringComparison.OrdinalIgnoreCase);
        }

        private bool FilterIReportsBycbTypeAndExtensionSelection(IReport report)
        {
            return report != null;
        }

        private int GetImageIndexForLocation(object location, bool opened)
        {
            IFolder folder = location as IFolder;
            if (folder != null)
            {
                switch (folder.FolderType)
                {
                    case FolderTypeEnum.Global:
                        return globalIconList[0];
                    case FolderTypeEnum.Local:
                    // My Reports folders share the local folder icon, and unknown folder types
                    // fall back to the plain folder icon.
                    case FolderTypeEnum.MyReports:
                        return localIconList[0];
                    case FolderTypeEnum.Templates:
                        return templatesIconList[0];
                    default:
                        return folderIconList[0];
                }
            }
            DriveInfo drive = location as DriveInfo;
            if (drive != null)
            {
                switch (drive.DriveType)
                {
                    case DriveType.CDRom:
                        return dvdIconList[0];
                    case DriveType.Network:
                        return lanIconListOnline[0];
                    case DriveType.Removable:
                        return flashIconList[0];
                    default:
                        return hddIconList[0];
                }
            }
            return folderIconList[0];
        }

        /// <summary>Sorts the list by a column (the same column again turns the order round when asked).</summary>
        private void SortOutReportView(int column, bool toggle)
        {
            // The order flips only when toggling is asked for and the same column is sorted again;
            // a new column keeps the previous order. For example, with the order Ascending, a
            // first toggled sort of column 2 keeps Ascending and a second one gives Descending.
            if (toggle && column == lastColumnIndexSort)
            {
                lastSortingOrder = lastSortingOrder == System.Windows.Forms.SortOrder.Ascending ? System.Windows.Forms.SortOrder.Descending : System.Windows.Forms.SortOrder.Ascending;
            }
            lastColumnIndexSort = column;
            // Column 0 and below reach the comparer as -1.
            lvReports.ListViewItemSorter = new ReportViewItemComparer(column <= 0 ? -1 : column, lastSortingOrder);
            lvReports.Sort();
            UpdateColumnsToSorting();
        }

        private void SetButtonIcons(bool large)
        {
            vToolStrip.ImageList = Torvodex.Reporting.Controls.ImageManager.Singleton.ImageList;
        }

        /// <summary>Shows the location buttons that have a location behind them.</summary>
        private void UpdateIconListButtons()
        {
            // Catalog buttons are hidden in disk-only mode, and each one is enabled only if its
            // folder was found.
            btnGlobal.Visible = !bFileSystemOnly;
            btnLocal.Visible = !bFileSystemOnly;
            btnTemplates.Visible = !bFileSystemOnly;
            btnGlobal.Enabled = globalFolder != null;
            btnLocal.Enabled = localFolder != null;
            btnTemplates.Enabled = templatesFolder != null;
        }

        private void CheckViewButtonIcon(int viewType)
        {
            ToolStripMenuItem[] items = { ddbtnViewLargeIcons, ddbtnViewDetails, ddbtnViewSmallIcons, ddbtnViewList, ddbtnViewTile };
            // Out-of-range view types are ignored. Only one item is checked here; nothing here
            // clears the others, and UncheckMenuItems does that for a collection.
            if (viewType >= 0 && viewType < items.Length)
            {
                items[viewType].Checked = true;
            }
        }

        private static void UncheckMenuItems(ToolStripItemCollection items)
        {
            foreach (ToolStripItem item in items)
            {
                // Separators and other non-menu items are skipped.
                ToolStripMenuItem menuItem = item as ToolStripMenuItem;
                if (menuItem != null)
                {
                    menuItem.Checked = false;
                }
            }
        }

        private ITreeNode GetNodeFromUserData(ITreeNode parent, object data)
        {
            return GetNodeFromUserData(parent, data, false);
        }

        /// <summary>The child of a node that stands for the data (a folder by ID, a directory or drive by path, a computer by name).</summary>
        private ITreeNode GetNodeFromUserData(ITreeNode parent, object data, bool isDrive)
        {
            // Searches only the node's direct children, and the first match wins.
            foreach (ITreeNode child in parent.GetChilds(false))
            {
                object userData = child.UserData;
                if (data is IFolder && userData is IFolder && ((IFolder)data).ID == ((IFolder)userData).ID)
                    return child;
                if (data is DirectoryInfo)
                {
                    string path = ((DirectoryInfo)data).FullName;
                    // With isDrive, a drive node matches a directory that is that drive's root,
                    // for example DirectoryInfo "C:\" matching the drive whose root is "C:\".
                    if (isDrive && userData is DriveInfo && CompareStrings(((DriveInfo)userData).RootDirectory.FullName, path, true))
                        return child;
                    if (userData is DirectoryInfo && CompareStrings(((DirectoryInfo)userData).FullName, path, true))
                        return child;
                }
                if (data is SharedNetwork.SharedComputerInfo && userData is SharedNetwork.SharedComputerInfo
                    && CompareStrings(((SharedNetwork.SharedComputerInfo)data).ComputerName, ((SharedNetwork.SharedComputerInfo)userData).ComputerName))
                    return child;
            }
            return null;
        }

        /// <summary>Splits a UNC path into its computer and the directories from the share down to it.</summary>
        private bool GetComputerAndParentDirs(DirectoryInfo dir, out SharedNetwork.SharedComputerInfo computer, ref List<DirectoryInfo> folders)
        {
            computer = null;
            // For \\srv\share\reports the parts are srv, share and reports. The computer is srv,
            // and the folders are \\srv\share\ and \\srv\share\reports\, each ending in a
            // backslash.
            string[] parts = dir.FullName.Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
            // With fewer than two parts the method returns false, leaving computer null and
            // folders untouched.
            if (parts.Length < 2)
            {
                return false;
            }
            computer = new SharedNetwork.SharedComputerInfo(parts[0], 0, string.Empty, new SharedNetwork.NetworkBrowser(appContext));
            folders = new List<DirectoryInfo>();
            string path = @"\\" + parts[0];
            for (int i = 1; i < parts.Length; i++)
            {
                path += @"\" + parts[i];
                folders.Add(new DirectoryInfo(path + @"\"));
            }
            return true;
        }

        /// <summary>
        /// Opens the tree from the repository root down to the folder's parent: the outermost
        /// folder (last in the list) first, each found below the node opened before it.
        /// </summary>
        private void NavigateFromRootToParent(ref ITreeNode parentNode, ref LinkedList<IFolder> ascendants, bool unused)
        {
            // On success parentNode ends as the deepest opened node and ascendants is empty. If a
            // folder is not found, the loop stops with parentNode null and the unmatched folders
            // left in the list, which the caller sees through the ref parameters.
            while (ascendants.Count > 0 && parentNode != null)
            {
                IFolder searchInfo = ascendants.Last.Value;
                ITreeNode found = GetNodeFromUserData(parentNode, searchInfo);
                if (found == null)
                {
                    // When a folder is not a direct child, each child is searched as well, so a
                    // folder one level further down is still found.
                    foreach (ITreeNode child in parentNode.GetChilds(false))
                    {
                        found = GetNodeFromUserData(child, searchInfo);
                        if (found != null)
                            break;
                    }
                }
                parentNode = found;
                if (parentNode == null)
                    break;
                // A node without loaded children is filled before it is opened, so the next search
                // has children to look through.
                if (parentNode.HasChildren == false)
                    FillTreeNode(parentNode, true);
                parentNode.Opened = true;
                ascendants.RemoveLast();
            }
        }

        private void ddbtnBack_DropDownItemClick(object sender, EventArgs e)
        {
            ToolStripItem item = sender as ToolStripItem;
            if (item != null && item.Tag != null)
            {
                // The item's Tag holds the stored location. Moving to it is recorded in history
                // like any other change.
                FolderChanged(item.Tag, true);
            }
        }

        private void cmiFullPathCopy_Click(object sender, EventArgs e)
        {
            ListViewItem item = SelectedItem;
            // Copies the fourth column's text, and only when the item has that many sub-items.
            if (item != null && item.SubItems.Count > 3)
            {
                Clipboard.SetText(item.SubItems[3].Text);
            }
        }
    }
}
