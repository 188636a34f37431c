/*
 * Supports the report open/save dialog's list view, path matching and keyboard handling. A
 * comparer sorts items so that folder-like tags (directories, IFolder, shortcuts) come before
 * file-like tags (FileInfo, IReport), then by a text column. ShortcutInfo resolves a .lnk file's
 * target through the Windows Shell COM object and checks whether that target is usable.
 * ChangeViewType switches lvReports between display modes and resets the sort state kept in
 * lastColumnIndexSort and lastSortingOrder. Path helpers that ignore case and a trailing backslash
 * drive the tag lookups, and ProcessCmdKey maps function keys and Ctrl shortcuts onto clicks of
 * the dialog's toolbar buttons.
 */
#region Using Directives

using Torvodex.Common.Controls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.ObjectModel;

using SharedNetwork;

using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

#endregion

namespace Torvodex.Reporting.Forms
{
    #region public class OpenSaveAsDialog : System.Windows.Forms.Form

    /// <summary>
    /// The OpenSaveAsDialog class 
    /// </summary>
    public partial class OpenSaveAsDialog : System.Windows.Forms.Form
    {
        #region public class ReportViewItemComparer : IComparer

        /// <summary>
        /// Orders ListViewItems in two stages. Grouping by tag type wins over the sort order: a
        /// folder against a file gives -1 even when sorting descending, so folders stay on top in
        /// both directions. Items in the same group are compared as text, ignoring case, under the
        /// current culture.
        /// </summary>
        private class ReportViewItemComparer : IComparer
        {
            /// <summary>
            /// Subitem index to compare, where -1 means the item's own Text. SubItems[0] holds that
            /// same text, so 0 and -1 order items alike.
            /// </summary>
            private int col;
            private SortOrder so;

            public ReportViewItemComparer()
            {
                col = 0;
                so = SortOrder.Ascending;
            }

            public ReportViewItemComparer(int iColumnIndex)
            {
                col = iColumnIndex;
                so = SortOrder.Ascending;
            }

            public ReportViewItemComparer(int iColumnIndex, SortOrder sorting)
            {
                col = iColumnIndex;
                so = sorting;
            }

            public int Compare(object x, object y)
            {
                int returnVal = 0;
                ListViewItem i1 = x as ListViewItem;
                ListViewItem i2 = y as ListViewItem;

                // Only a folder-like tag paired with a file-like tag is decided here. Two folders,
                // two files, or any tag outside these types fall through to the text comparison.
                if ((i1.Tag is DirectoryInfo || i1.Tag is IFolder || i1.Tag is OpenSaveAsDialog.ShortcutInfo) &&
                            (i2.Tag is FileInfo || i2.Tag is IReport))
                {
                    returnVal = -1;
                }
                else if ((i2.Tag is DirectoryInfo || i2.Tag is IFolder || i2.Tag is OpenSaveAsDialog.ShortcutInfo) &&
                            (i1.Tag is FileInfo || i1.Tag is IReport))
                {
                    returnVal = 1;
                }
                else
                {
                    if (col == -1)// Ordenar por nombre.
                    {
                        returnVal = String.Compare(i1.Text, i2.Text, System.StringComparison.CurrentCultureIgnoreCase);
                    }
                    else// Ordenamos con respecto a la columna [iColumnIndex]-ésima.
                    {
                        // Both items need more than col subitems, because SubItems throws for an
                        // index past its count.
                        returnVal = String.Compare(i1.SubItems[col].Text, i2.SubItems[col].Text, System.StringComparison.CurrentCultureIgnoreCase);
                    }

                    // Negating flips only the order within a group. For example, "a" against "B"
                    // gives a negative value ascending and a positive value descending.
                    if (so == SortOrder.Descending)
                    {
                        returnVal = returnVal * (-1);
                    }
                }

                return returnVal;
            }
        }

        #endregion

        #region public class ShortcutInfo - Support class to provide/extract information of LNK shortcuts in the OpenSave dialog

        /// <summary>
        /// Provides/extract information of LNK shortcuts in the OpenSaveDialog
        /// </summary>
        public class ShortcutInfo
        {
            /// <summary>
            /// The .lnk file itself, which LNKFile exposes and IsValid checks for existence.
            /// </summary>
            private FileInfo file;
            /// <summary>
            /// Holds "" when the target could not be resolved. Both constructors set it once, so it
            /// does not follow later changes to the shortcut.
            /// </summary>
            private string sTargetPath = "";

            public ShortcutInfo(string sPath)
            {
                sTargetPath = GetTargetPathFromLNK(sPath);
                file = new FileInfo(sPath);
            }

            public ShortcutInfo(FileInfo file)
            {
                this.file = file;
                sTargetPath = GetTargetPathFromLNK(file.FullName);
            }

            /// <summary>
            /// Returns "" when the file is missing or when any Shell step yields null: the folder
            /// namespace, the item, or its link. Otherwise it returns the link target's path. A
            /// folder item that is not a shortcut can make the GetLink cast throw rather than
            /// return "".
            /// </summary>
            private string GetTargetPathFromLNK(string sFilePath)
            {
                FileInfo file = new FileInfo(sFilePath);
                if (file.Exists)
                {
                    // Creates the Shell automation object by its CLSID through COM, so this
                    // depends on the Windows Shell being registered.
                    Shell32.Shell objShell = (Shell32.Shell)Activator.CreateInstance(Type.GetTypeFromCLSID(new Guid("13709620-C279-11CE-A49E-444553540000")));

                    Shell32.Folder objFldr = objShell.NameSpace(file.DirectoryName);

                    if (objFldr == null)
                        return "";

                    Shell32.FolderItem shortCutLink = objFldr.Items().Item(file.FullName);
                    if (shortCutLink == null)
                        return "";

                    Shell32.IShellLinkDual2 link = (Shell32.IShellLinkDual2)shortCutLink.GetLink;
                    if (link == null)
                        return "";

                    return link.Target.Path;
                }
                return "";
            }

            public string TargetPath
            {
                get
                {
                    return sTargetPath;
                }
            }

            public FileInfo LNKFile
            {
                get
                {
                    return file;
                }
            }


            /// <summary>
            /// A shortcut counts as valid only if the .lnk still exists and its target is
            /// non-empty. Local targets must also be existing directories, so a shortcut to a file
            /// is invalid.
            /// </summary>
            public bool IsValid
            {
                get
                {
                    bool bReturnVal = true;
                    bReturnVal = LNKFile.Exists && !String.IsNullOrEmpty(sTargetPath);

                    if (bReturnVal)
                    {
                        if (TargetIsLocal)
                        {
                            // A local target that no longer exists, or that is not a directory,
                            // makes the shortcut invalid.
                            bReturnVal = bReturnVal && Directory.Exists(sTargetPath);
                        }
                        else
                        {
                            // the next method works only for base paths
                            // network paths need to be checked differenty

                            string[] path = sTargetPath.Split("\\".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

                            // "\\server" splits into one segment and is accepted without a check.
                            // "\\server\share" splits into two segments, and File.GetAttributes
                            // must report Directory, which throws if the path cannot be reached.
                            if (path.Length > 1) // We receive the source computer and one share folder
                            {
                                bReturnVal = bReturnVal && (File.GetAttributes(sTargetPath) & FileAttributes.Directory) == FileAttributes.Directory;
                            }

                        }
                    }

                    return bReturnVal;
                }

            }


            public bool TargetIsLocal
            {
                get
                {
                    // An empty target also counts as local, because "" does not start with a
                    // double backslash.
                    return !sTargetPath.Trim().StartsWith(@"\\");//The identifier of the starting path of remote resources is "\\"
                }
            }

        }
        #endregion

        #region Private Attributes
        /// <summary>
        /// Read once when the type initializes, from whichever thread triggers that. Later culture
        /// changes on any thread are not picked up.
        /// </summary>
        private static CultureInfo currentCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
        #endregion

        #region Private methods

        #region void ChangeViewType(int iViewType, bool bPerformLayout)

        /// <summary>
        /// void ChangeViewType
        /// </summary>
        /// <param name="iViewType"></param>
        /// <param name="bPerformLayout"></param>
        private void ChangeViewType(int iViewType, bool bPerformLayout)
        {
            // Clears the check marks in both the toolbar dropdown and the context menu before the
            // icon for the new view is set, so that only one view appears selected.
            UncheckMenuItems(ddbtnView.DropDownItems);
            UncheckMenuItems(cmiView.DropDownItems);
            CheckViewButtonIcon(iViewType);

            // Every switch resets sorting to the item name (-1) in ascending order. The Details
            // case then overrides the column with 0.
            this.iViewType = iViewType;
            lastColumnIndexSort = -1;
            lastSortingOrder = SortOrder.Ascending;

            switch (iViewType)
            {
                case (int)ViewType.IconsLarge: //Lista de iconos grandes
                    lvReports.View = View.LargeIcon;
                    break;
                case (int)ViewType.Details://Detalles
                    CleanColumnsInView();
                    lastColumnIndexSort = 0;
                    lvReports.View = View.Details;

                    // Restores each column's remembered width. columnsRealWidth must therefore
                    // have at least as many entries as lvReports has columns.
                    for (int i = 0; i < lvReports.Columns.Count; i++)
                    {
                        lvReports.Columns[i].Width = columnsRealWidth[i];
                    }

                    UpdateColumnsInView();
                    lvReports.HeaderStyle = ColumnHeaderStyle.Clickable;
                    break;
                case (int)ViewType.IconsSmall: //Lista de Iconos Pequeños
                    for (int i = 0; i < lvReports.Columns.Count; i++)
                    {
                        lvReports.Columns[i].Width = 123;
                    }
                    lvReports.View = View.SmallIcon;
                    break;
                // The list view is rendered as Details with the header hidden. The first column
                // spans the control's width and every other column is zero-width, so only names
                // show.
                case (int)ViewType.List://Lista
                    if (lvReports.View != View.Details)
                    {
                        lvReports.View = View.Details;
                    }

                    lvReports.HeaderStyle = ColumnHeaderStyle.None;
                    lvReports.Columns[0].Width = lvReports.Width;
                    for (int i = 1; i < lvReports.Columns.Count; i++)
                    {
                        lvReports.Columns[i].Width = 0;
                    }
                    break;
                // Tile uses the same LargeIcon mode as IconsLarge.
                case (int)ViewType.Tile: //Iconos Grandes
                    lvReports.View = View.LargeIcon;
                    break;
                default:
                    //Do nothing
                    break;
            }

            if (bPerformLayout)
            {
                // Callers pass false when they will lay out the control themselves, which avoids
                // an extra layout pass.
                lvReports.PerformLayout();
            }
        }
        #endregion

        #region private bool CompareStrings(string path1, string path2, bool bIsPath)

        /// <summary>
        /// Method that compares paths and/or path name.
        /// </summary>
        /// <param name="path1">First string</param>
        /// <param name="path2">Second string</param>
        /// <param name="bIsPath">Boolean value that determines if the string is a path</param>
        /// <returns>Boolean value that determines if the two strings are the same</returns>
        private bool CompareStrings(string path1, string path2, bool bIsPath)
        {
            string sPath1 = path1;
            string sPath2 = path2;

            // Appending a missing backslash makes "C:\Reports" equal "c:\reports\". The comparison
            // uses invariant culture and ignores case.
            if (bIsPath)
            {
                sPath1 += sPath1.EndsWith("\\") ? "" : "\\";
                sPath2 += sPath2.EndsWith("\\") ? "" : "\\";
            }

            return String.Compare(sPath1, sPath2, StringComparison.InvariantCultureIgnoreCase) == 0;
        }
        #endregion

        #region private bool ContainsSubPath(string path, string subPath, bool bIsPath)

        /// <summary>
        /// Method that determines if the path contains a subpath
        /// </summary>
        /// <param name="path">Path</param>
        /// <param name="subPath"></param>
        /// <param name="bIsPath"></param>
        /// <returns></returns>
        private bool ContainsSubPath(string path, string subPath, bool bIsPath)
        {
            // Both strings are lowercased, so the match ignores case.
            string tempPath = path.ToLowerInvariant();
            string tempSubPath = subPath.ToLowerInvariant();
            // The trailing backslash keeps a partial folder name from matching. For example,
            // "c:\reports\" does not contain "c:\rep\".
            if (bIsPath)
            {
                tempPath += tempPath.EndsWith("\\") ? "" : "\\";
                tempSubPath += tempSubPath.EndsWith("\\") ? "" : "\\";
            }

            // Matches the sub-path anywhere in the string, not only as a prefix.
            return tempPath.Contains(tempSubPath);
        }
        #endregion

        #region private ListViewItem GetItemByItsTag(IFolder folder)

        /// <summary>
        /// Method that obtains a ListViewItem object from a ListView in based on a folder result
        /// </summary>
        /// <param name="folder">Folder</param>
        /// <returns>ListViewItem object</returns>
        private ListViewItem GetItemByItsTag(IFolder folder)
        {
            IFolder tagFolder = null;

            // Linear scan that returns the first item whose IFolder tag has the same UniquePath
            // under CompareStrings rules, or null if none matches.
            foreach (ListViewItem item in lvReports.Items)
            {
                tagFolder = item.Tag as IFolder;
                if (tagFolder != null && CompareStrings(tagFolder.UniquePath, folder.UniquePath, true))
                {
                    return item;
                }
            }

            return null;//When the item was no found
        }
        #endregion

        #region private ListViewItem GetItemByItsTag(DirectoryInfo dir)

        /// <summary>
        /// Method that obtains a ListViewItem object from a ListView in based on a directory result
        /// </summary>
        /// <param name="dir">Directory Result</param>
        /// <returns>ListViewItem object</returns>
        private ListViewItem GetItemByItsTag(DirectoryInfo dir)
        {
            DirectoryInfo tagDir = null;

            // Same scan for DirectoryInfo tags, matching on FullName, so "C:\A" finds an item
            // tagged "c:\a\".
            foreach (ListViewItem item in lvReports.Items)
            {
                tagDir = item.Tag as DirectoryInfo;
                if (tagDir != null && CompareStrings(tagDir.FullName, dir.FullName, true))
                {
                    return item;
                }
            }

            return null;//When the item was no found
        }
        #endregion

        #region private int GetIconIndexFromExtension(string fileExtension)

        /// <summary>
        /// Method that obtains an index from the icons according to the specified file extension.
        /// </summary>
        /// <param name="fileExtension">file extension</param>
        /// <returns>Returns the index of the icons</returns>
        private int GetIconIndexFromExtension(string fileExtension)
        {
            //Convert the fileextension to lower case
            fileExtension = fileExtension.ToLower();

            // Expects the extension with its leading dot, such as ".XLSX", which is lowercased
            // first. Spreadsheet and text types share one icon, and any unlisted extension falls
            // to the default index.
            switch (fileExtension)
            {
                case ".xml":
                    return 76;
                case ".dar":
                    return 18;
                case ".alv":
                    return 8;
                case ".xls":
                case ".xlsx":
                case ".xlsm":
                case ".xlt":
                case ".xltx":
                case ".csv":
                case ".txt":
                case ".xlk":		// WT-6562
                    return 34;
                case ".lnk":
                    return 120;
                default:
                    return 331;
            }
        }
        #endregion

        #region Key Events

        #region protected override bool ProcessCmdKey(ref Message msg, Keys keyData)

        /// <summary>
        /// ProcessCmdKey() 
        /// </summary>
        /// <param name="msg">Message object</param>
        /// <param name="keyData">Keys object</param>
        /// <returns>Returns an Boolean value</returns>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Each shortcut acts only when its target control allows it. Most check Enabled, the
            // navigation buttons also check Visible, and F8 to F10 check Visible only. Handled
            // keys still end in base.ProcessCmdKey, so the return value always comes from the base
            // form.
            switch (keyData)
            {
                case Keys.F2: //F2
                    // Rename starts only for folders, directories, reports and files. Shortcut
                    // items and other tags are left out.
                    if (SelectedItem != null &&
                        (SelectedItem.Tag is IFolder || SelectedItem.Tag is DirectoryInfo ||
                        SelectedItem.Tag is IReport || SelectedItem.Tag is FileInfo))
                    {
                        SelectedItem.BeginEdit();
                    }
                    break;

                case Keys.F4: //F4
                    // The location dropdown opens only in appearance modes that show it, so Tree
                    // and Unknown are skipped.
                    if (appearanceType != AppearanceType.Tree && appearanceType != AppearanceType.Unknown)
                        cbTreeLocations.DroppedDown = true;
                    break;

                case Keys.F5: //F5
                    if (btnGlobal.Visible && btnGlobal.Enabled)
                        btnGlobal.PerformClick();
                    break;

                // Alt+Left is not handled. Only Ctrl+Left navigates back, through the dropdown
                // button's main part.
                case Keys.Control | Keys.Left: //LEFT - CTRL
                    if (ddbtnBack.Enabled)
                        ddbtnBack.PerformButtonClick();
                    break;

                case Keys.Control | Keys.Up: //UP - CTRL
                    if (btnLevelUp.Enabled)
                        btnLevelUp.PerformClick();
                    break;

                case Keys.F6: //F6
                    if (btnLocal.Visible && btnLocal.Enabled)
                        btnLocal.PerformClick();
                    break;

                case Keys.F7: //F7
                    if (btnTemplates.Visible && btnTemplates.Enabled)
                        btnTemplates.PerformClick();
                    break;

                case Keys.F8: //F8
                    if (btnMyDocs.Visible)
                        btnMyDocs.PerformClick();
                    break;

                case Keys.F9: //F9
                    if (btnMyComp.Visible)
                        btnMyComp.PerformClick();
                    break;

                case Keys.F10: //F10
                    if (btnMyNet.Visible)
                        btnMyNet.PerformClick();
                    break;

                // A first Escape returns focus to the list, and a second press with the list
                // focused cancels the dialog.
                case Keys.Escape://Escape
                    if (lvReports.Focused)
                    {
                        btnCancel.PerformClick();
                    }
                    else
                    {
                        lvReports.Focus();
                    }
                    break;

                case Keys.Return:
                    // The bAlreadySaving guard keeps a repeated Enter from starting a second save.
                    // Enter also acts only while the name box has focus and holds text.
                    if (!bAlreadySaving)
                        if (cbName.Focused && cbName.Text != "" && cbName.Text != null)
                        {
                            btnOpenSave.PerformClick();
                        }
                    break; ;

                case Keys.R | Keys.Control: //refresh
                    if (btnRefresh.Enabled) btnRefresh.PerformClick();
                    break;

                case Keys.Delete | Keys.Control: //delete
                    if (btnDelete.Enabled) btnDelete.PerformClick();
                    break;

                case Keys.N | Keys.Control:
                    if (btnNewFolder.Enabled) btnNewFolder.PerformClick();
                    break;

                // Calls the copy-path handler directly with null event args, so that handler must
                // not read its EventArgs.
                case Keys.Shift | Keys.C | Keys.Control:
                    if (SelectedItem != null)
                        cmiFullPathCopy_Click(this, null);
                    break;

                default:
                    return base.ProcessCmdKey(ref msg, keyData);
            }

            return base.ProcessCmdKey(ref msg, keyData);
        }
        #endregion

        #endregion
        #endregion
    }
    #endregion
}
