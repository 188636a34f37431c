/*
 * Implements a modal dialog in which the user builds a structure selection for a list. The left
 * pane is a member browser with check boxes and with level, range and search tools; the right pane
 * is a tree of the selections built so far. Checking members, clicking levels or running the
 * children, descendants and range commands each create a Selection. AddSelection drops duplicates,
 * adds a node for each new one to listDocTree and appends it to membersSelection.Selections, so
 * the tree and the collection grow together. Assigning MembersSelection rebuilds the tree from a
 * clone, validates member names against the list and flags unresolved nodes with errors that keep
 * OK from closing the dialog.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Torvodex.Olap.ObjectModel;
using Torvodex.Common.Tools;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.Controls;
using Torvodex.Common.Controls;
using AlnoLix.ObjectModel;
using Torvodex.ListControls;
using Torvodex.List.Executor.ListObjectModel;

namespace Torvodex.Reporting.Forms
{
    /// <summary>
    /// The caller assigns MembersSelection before showing the dialog and reads it back after OK.
    /// btnOK_Click keeps the dialog open while the selection collection is empty or any tree node
    /// reports errors.
    /// </summary>
    public class SelectElementsForm : Form
    {
        /// <summary>
        /// Windows key-down message id; ProcessCmdKey compares against it so that Escape is handled
        /// on the key press.
        /// </summary>
        private const int WM_KEYDOWN = 0x0100;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.ToolStrip tsMemberBrowser;
        private System.Windows.Forms.SplitContainer splitContainer1;
        /// <summary>
        /// Left pane: the hierarchy browser whose check boxes and selected nodes drive every add
        /// command.
        /// </summary>
        private Torvodex.Reporting.Controls.MemberBrowser memberBrowser;
        /// <summary>
        /// Right pane view; it displays listDocTree, which InitializeSelections creates and binds.
        /// </summary>
        private Torvodex.ListControls.ListViewTree listViewTree;
        private System.Windows.Forms.ToolStrip tsSelections;
        /// <summary>
        /// Level drop-down built in InitializeMemberBrowser. Each drop-down item's Tag holds the
        /// ILevel itself, not a SelectionType, and its Checked flag mirrors whether a
        /// LevelSelection for that level is in the collection.
        /// </summary>
        private System.Windows.Forms.ToolStripDropDownButton tsddLevels;
        /// <summary>
        /// Toggle button with CheckOnClick; its Checked state decides whether searchBar is attached
        /// to the browser.
        /// </summary>
        private System.Windows.Forms.ToolStripButton tsSearch;
        /// <summary>
        /// Created in the constructor and attached to the browser only while tsSearch is checked;
        /// its events are wired in InitializeMemberBrowser.
        /// </summary>
        private Torvodex.Reporting.Controls.SearchBar searchBar;
        /// <summary>
        /// Document model behind listViewTree. The handlers read each node's UserData as the
        /// Selection it shows, which is how removals find what to delete from the collection.
        /// </summary>
        private Torvodex.ListControls.ListDocTree listDocTree;
        /// <summary>
        /// The selection collection the dialog edits and returns. AddSelection and the remove
        /// helpers keep it in step with the nodes of listDocTree.
        /// </summary>
        private StructureSelection membersSelection;
        /// <summary>
        /// Shows the empty-selection error next to the OK button; AddSelection clears it as soon as
        /// anything is added.
        /// </summary>
        private System.Windows.Forms.ErrorProvider epSelections;

        /// <summary>
        /// Members currently checked in the browser, keyed by unique name. ReloadMemberBrowser
        /// re-checks them after every reload, and duplicates are ignored on add.
        /// </summary>
        private readonly Dictionary<String, DatabaseObjectModel.MemberData> checkedMembers = new Dictionary<String, DatabaseObjectModel.MemberData>();
        /// <summary>
        /// Caption cache shared by GetLevelCaption and GetMemberCaption, keyed by unique name. It
        /// holds only entries whose caption differs from the unique name.
        /// </summary>
        private readonly Dictionary<String, String> uniqueNamesToNames = new Dictionary<string, string>();
        /// <summary>
        /// Context menu items for browser nodes. memberBrowser_NodeContextMenuRequested hands out
        /// an enumerator over them, and the enable and disable helpers find them by their
        /// SelectionType tag.
        /// </summary>
        private readonly List<ToolStripItem> toolStripItems = new List<ToolStripItem>();

        /// <summary>
        /// Construction order matters: the designer controls must exist before the Initialize
        /// helpers fill toolbars and bind the browser and tree.
        /// </summary>
        public SelectElementsForm(IApplicationContext appContext, IList list)
        {
            // The manager is built from this form and a key made by joining the application's
            // registry root and short version; the reference is not kept in a field.
            FormsManager formsManager = new FormsManager(this, appContext.ApplicationInfo.RegistryRoot + appContext.ApplicationInfo.ShortVersion);
            this.AcceptButton = this.btnOK;
            this.searchBar = new SearchBar();
            // membersSelection starts with an empty list so that AddSelection and btnOK_Click can
            // use Selections.Count before any MembersSelection assignment.
            this.membersSelection = new StructureSelection();
            this.membersSelection.Selections = new GenericList<Selection>();

            // Creates the buttons, toolbars, split container, browser and tree view that every
            // following step uses.
            this.InitializeComponent();

            // Builds the browser toolbars and context items first, then InitializeSelections reads
            // tsSelections.Items by index, and the error provider comes last.
            InitializeMemberBrowser(appContext, list);
            InitializeSelections();
            InitializeErrorProvider();

            this.memberBrowser.AllowColumnsState(MemberBrowserBase.TypesOfView.Members);

            // Search columns are built after the reload, each one mapping an attribute's Caption
            // to Caption and its Value to UniqueName.
            this.memberBrowser.Reload();
            searchBar.SetColumns(this.memberBrowser.Document.RealMemberAttributes.Select(x =>
                new SearchBar.ColumnInfo {Caption = x.Caption, UniqueName = x.Value}));
        }

        /// <summary>
        /// The getter returns the live collection that the dialog has been editing, including any
        /// edits made before Cancel.
        /// </summary>
        public StructureSelection MembersSelection
        {
            get { return membersSelection; }
            set 
            { 
                // The dialog works on the result of Clone, not on the assigned object.
                // LoadMemberSelection then clears the tree, level checks and remembered checks and
                // rebuilds them from the clone.
                this.membersSelection = value.Clone() as StructureSelection; 
                LoadMemberSelection(this.membersSelection); 
            }
        }

        /// <summary>
        /// Escape pressed anywhere in the form closes it with a Cancel result. Returning true stops
        /// the key from reaching the focused control; every other key goes to the base handling.
        /// </summary>
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (msg.Msg == WM_KEYDOWN && keyData == Keys.Escape)
            {
                Close();
                DialogResult = DialogResult.Cancel;
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        /// <summary>
        /// The browser asks for node menu items; the shared context list is offered, and then
        /// range-on-level is enabled or disabled for the current browser selection before the menu
        /// shows.
        /// </summary>
        private void memberBrowser_NodeContextMenuRequested(object sender, Controls.NodeContextMenuRequestedEventArgs e)
        {
            e.MenuItems = toolStripItems.GetEnumerator();
            UpdateToolStripMenuItems();
        }

        /// <summary>
        /// Click on the range drop-down button: refreshes whether range-on-level applies before the
        /// user picks a sub-item.
        /// </summary>
        private void OnToolStripMenuItemRange(object sender, EventArgs e)
        {
            UpdateToolStripMenuItems();
        }

        /// <summary>
        /// A null level gets the generic level icon; otherwise the icon is chosen by the level's
        /// number.
        /// </summary>
        public static Images GetLevelIcon(ILevel level)
        {
            if (level != null)
            {
                return GetLevelIcon(level.Number);
            }
            return Images.Level;
        }

        /// <summary>
        /// Numbers 0 to 5 map to dedicated icons, 0 being the all level; any other number, for
        /// example 7 or -1, falls to the generic Level icon.
        /// </summary>
        public static Images GetLevelIcon(int levelNumber)
        {
            Images icon;
            switch (levelNumber)
            {
                case 0:
                    icon = Images.AllLevel;
                    break;
                case 1:
                    icon = Images.Level1;
                    break;
                case 2:
                    icon = Images.Level2;
                    break;
                case 3:
                    icon = Images.Level3;
                    break;
                case 4:
                    icon = Images.Level4;
                    break;
                case 5:
                    icon = Images.Level5;
                    break;
                default:
                    icon = Images.Level;
                    break;
            }
            return icon;
        }

        #region Event Handlers

        /// <summary>
        /// Setting the form's DialogResult back to None inside the Click handler cancels the close
        /// that the OK button's own DialogResult would trigger, so the dialog stays open. Column
        /// state is saved before the checks, even when the dialog stays open.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            memberBrowser.HiddenColumnsStateSave();
            // Any node returned by GetChilds(true) that reports HasErrors, such as one marked by
            // AddErrorProvider during LoadMemberSelection, blocks closing.
            foreach (ITreeNodeExt2 node in listDocTree.RootNode.GetChilds(true))
            {
                if (node.HasErrors)
                {
                    DialogResult = DialogResult.None;
                }
            }
            // With an empty collection the error icon is placed to the middle-left of OK with 2
            // pixels of padding; the next AddSelection clears it.
            if (membersSelection.Selections.Count == 0)
            {
                DialogResult = DialogResult.None;
                epSelections.SetIconAlignment(btnOK, ErrorIconAlignment.MiddleLeft);
                epSelections.SetIconPadding(btnOK, 2);
                epSelections.SetError(btnOK, Torvodex.Reporting.Forms.Resources.Strings.MEMBERS_SELECTION_EMPTY_SELECTION);
            }
        }

        /// <summary>
        /// Keeps three things in step for one browser checkbox: the MemberSelection node, its entry
        /// in the collection, and the remembered checked member used after reloads.
        /// </summary>
        private void memberBrowser_CheckStateChanged(object sender, MemberCheckedEventArgs e)
        {
            if (e.Checked)
            {
                MemberSelection memberSelection = new MemberSelection(GetTypedString(e.Member.UniqueName, e.Member.Caption));
                // AddSelection ignores a member already present, matched by unique name without
                // regard to case, but the member is still remembered as checked below.
                AddSelection(memberSelection);
                AddCheckedMember(e.Member);
            }
            else
            {
                // Unchecking removes the first root node of type MemberSelection with this unique
                // name from both the tree and the collection.
                RemoveMembersSelection(e.Member.UniqueName, SelectionType.MemberSelection);
                RemoveCheckedMember(e.Member.UniqueName);
            }
        }

        /// <summary>
        /// Wired to the browser's ActiveItemChanged event; it re-applies the list-type rules for
        /// which commands are enabled.
        /// </summary>
        private void memberBrowser_SelectionChanged(object sender, EventArgs e)
        {
            DisableMenuItems(memberBrowser.List);
        }

        /// <summary>
        /// The tree view has already deleted the node, so only the collection and browser state
        /// remain to update.
        /// </summary>
        private void listViewTree_NodeDeleted(object sender, ListControlEventArgs e)
        {
            ITreeNodeExt2 node = e.Node as ITreeNodeExt2;
            Selection selection = node.UserData as Selection;
            RemoveSelection(selection);
        }

        private void listViewTree_SelectionChanged(object sender, ListControlEventArgs e)
        {
            DisableButtonsOfToolStripSelection();
        }

        /// <summary>
        /// Relies on InitializeSelections adding Delete as item 0 and Delete All as item 1. Both
        /// are cleared and then re-enabled separately: for example, two nodes with none selected
        /// enable Delete All only.
        /// </summary>
        private void DisableButtonsOfToolStripSelection()
        {
            ToolStripButton tsDelete = tsSelections.Items[0] as ToolStripButton;
            ToolStripButton tsDeleteAll = tsSelections.Items[1] as ToolStripButton;
            tsDelete.Enabled = false;
            tsDeleteAll.Enabled = false;
            if (listDocTree.Count > 0)
            {
                tsDeleteAll.Enabled = true;
            }
            if (listDocTree.GetSelection().Count > 0)
            {
                tsDelete.Enabled = true;
            }
        }

        private void OnEventListRefreshed(object sender, EventArgs e)
        {
        }

        private void OnEventListUpdated(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// For each selected browser member, finds the hierarchy level with the same level number
        /// and adds a LevelSelection for it through the matching level drop-down item.
        /// </summary>
        private void OnSelectLevels(object sender, EventArgs e)
        {
            DatabaseObjectModel.MemberData[] members = memberBrowser.GetSelectedMembers();
            foreach (DatabaseObjectModel.MemberData member in members)
            {
                IOlapList olapList = memberBrowser.List as IOlapList;
                // Lists that are not OLAP lists, or that have no hierarchy levels, add nothing
                // here.
                if (olapList != null && olapList.Hierarchy != null && olapList.Hierarchy.Levels != null)
                {
                    foreach (ILevel level in olapList.Hierarchy.Levels)
                    {
                        if (member.LevelNumber == level.Number)
                        {
                            foreach (ToolStripItem item in tsddLevels.DropDownItems)
                            {
                                ToolStripMenuItem menuItem = item as ToolStripMenuItem;
                                // The drop-down item is matched by reference equality between its
                                // ILevel Tag and the level. An item that is already checked is
                                // skipped, so two selected members on the same level add that
                                // level once.
                                if (level == (item.Tag as ILevel) && !menuItem.Checked)
                                {
                                    LevelSelection levelSelection = new LevelSelection(GetTypedString(level.UniqueName, level.DisplayName));
                                    AddSelection(levelSelection);
                                    menuItem.Checked = true;
                                    break;
                                }
                            }
                            // Only the first level whose number matches is used for each member.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Toggle for one level drop-down item. Checked is read before it is changed here, because
        /// these items are not CheckOnClick, so it tells whether the level is currently selected.
        /// </summary>
        private void OnLevelClicked(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem != null)
            {
                ILevel level = menuItem.Tag as ILevel;
                if (level != null)
                {
                    if (!menuItem.Checked)
                    {
                        LevelSelection levelSelection = new LevelSelection(GetTypedString(level.UniqueName, level.DisplayName));
                        AddSelection(levelSelection);
                        menuItem.Checked = true;
                    }
                    else
                    {
                        // Unchecking removes the LevelSelection with the level's unique name from
                        // both the tree and the collection.
                        RemoveMembersSelection(level.UniqueName, SelectionType.Level);
                        menuItem.Checked = false;
                    }
                }
            }
        }

        /// <summary>
        /// Each selected node is removed from the tree first, then RemoveSelection drops it from
        /// the collection and unchecks the matching browser member or level item.
        /// </summary>
        private void OnDeleteMembersSelection(object sender, EventArgs e)
        {
            foreach (ITreeNode node in listDocTree.GetSelection())
            {
                Selection selection = node.UserData as Selection;
                listDocTree.RemoveNode(node.ID, false);
                RemoveSelection(selection);
            }
            // After deletion the first remaining root node is selected, so Delete stays usable for
            // repeated removals.
            if (listDocTree.Count > 0)
            {
                listDocTree.SelectNode(listDocTree.RootNode[0].ID, true, 0);
            }
            DisableButtonsOfToolStripSelection();
        }

        /// <summary>
        /// Removes every node returned by GetChilds(true), undoing member checks and level checks
        /// through RemoveSelection, and then disables both delete buttons.
        /// </summary>
        private void OnDeleteAllMembersSelection(object sender, EventArgs e)
        {
            foreach (ITreeNode node in listDocTree.RootNode.GetChilds(true))
            {
                Selection selection = node.UserData as Selection;
                listDocTree.RemoveNode(node.ID, false);
                RemoveSelection(selection);
            }
            DisableButtonsOfToolStripSelection();
        }

        /// <summary>
        /// Adds one ChildrenOf selection per selected browser member; IsSelectionAdded skips
        /// parents that already have one.
        /// </summary>
        private void OnAddChildrenOf(object sender, EventArgs e)
        {
            DatabaseObjectModel.MemberData[] members = memberBrowser.GetSelectedMembers();
            foreach (DatabaseObjectModel.MemberData member in members)
            {
                AddChildrenOf(member);
            }
        }

        /// <summary>
        /// Adds one Descendants selection per selected browser member, with duplicates dropped by
        /// unique name.
        /// </summary>
        private void OnSelectDescendants(object sender, EventArgs e)
        {
            DatabaseObjectModel.MemberData[] members = memberBrowser.GetSelectedMembers();
            foreach (DatabaseObjectModel.MemberData member in members)
            {
                AddDescendantsOf(member);
            }
        }

        /// <summary>
        /// Range on one level: the start is the first selected visible node in tree order, and the
        /// end is the last selected visible node on the start's level. For example, selecting A
        /// (level 2), B (level 3) and C (level 2) in that order gives A to C, with B ignored.
        /// </summary>
        private void OnAddRangeOnLevel(object sender, EventArgs e)
        {
            DatabaseObjectModel.MemberData[] members = memberBrowser.GetSelectedMembers();
            if (members.Length > 0)
            {
                DatabaseObjectModel.MemberData memberDataFrom = null;
                GetFirstSelectedMember(memberBrowser.Document.ListViewDocument.RootNode.GetChilds(false), ref memberDataFrom);
                DatabaseObjectModel.MemberData memberDataTo = null;
                if (memberDataFrom != null)
                {
                    // With a single selected member, the same node is found as the end, so the
                    // range spans one member.
                    GetLastSelectedMemberOnLevel(memberBrowser.Document.ListViewDocument.RootNode.GetChilds(false), memberDataFrom.LevelNumber, ref memberDataTo);
                }
                if (memberDataFrom != null && memberDataTo != null)
                {
                    AddRange(SelectionType.RangeOnLevel, memberDataFrom, memberDataTo);
                }
            }
        }

        /// <summary>
        /// Range across levels: the start is the first selected visible node in tree order and the
        /// end is the last, whatever their levels; with nothing selected both stay null and nothing
        /// is added.
        /// </summary>
        private void OnAddRangeOverLevels(object sender, EventArgs e)
        {
            DatabaseObjectModel.MemberData memberDataFrom = null;
            GetFirstSelectedMember(memberBrowser.Document.ListViewDocument.RootNode.GetChilds(false), ref memberDataFrom);
            DatabaseObjectModel.MemberData memberDataTo = null;
            GetLastSelectedMember(memberBrowser.Document.ListViewDocument.RootNode.GetChilds(false), ref memberDataTo);
            if (memberDataFrom != null && memberDataTo != null)
            {
                AddRange(SelectionType.RangeOverLevels, memberDataFrom, memberDataTo);
            }
        }

        /// <summary>
        /// tsSearch uses CheckOnClick, so Checked already holds the new state here. Hiding the bar
        /// also clears any active filter so the browser shows all members again.
        /// </summary>
        private void OnShowSearchToolbar(object sender, EventArgs e)
        {
            if (tsSearch.Checked)
            {
                memberBrowser.AttachCustomControl(searchBar);
                searchBar.FocusFindTextControl();
            }
            else
            {
                memberBrowser.ClearFilter();
                memberBrowser.AttachCustomControl((ICustomControl)null);
            }
        }

        /// <summary>
        /// Runs one search bar command under a wait cursor. When the bar is shown, the browser is
        /// reloaded first, and remembered checks are re-applied, before the find.
        /// </summary>
        private void OnFindOperationRequested(object sender, FindOperationEventArgs e)
        {
            Cursor currentCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            if (tsSearch.Checked)
            {
                ReloadMemberBrowser();
            }
            try
            {
                switch (e.Operation)
                {
                    case FindOperation.Find:
                        // Find clears the previous filter before finding all matches, while
                        // FindAll keeps it.
                        memberBrowser.ClearFilter();
                        memberBrowser.FindAllItems();
                        break;
                    case FindOperation.FindAll:
                        memberBrowser.FindAllItems();
                        break;
                    case FindOperation.FindNext:
                        memberBrowser.FindNextItem();
                        break;
                    case FindOperation.FindPrevious:
                        memberBrowser.FindPreviousItem();
                        break;
                    case FindOperation.Discard:
                        memberBrowser.ClearFilter();
                        break;
                    default:
                        // Unknown operations throw, and the finally block still restores the
                        // previous cursor.
                        throw new ArgumentOutOfRangeException();
                }
            }
            finally
            {
                Cursor.Current = currentCursor;
            }
            // With no browser selection after the search, the add commands are disabled, and level
            // selection is re-enabled only for OLAP lists.
            if (memberBrowser.GetSelectedMembers().Length == 0)
            {
                DisableAllMenuItems();
                EnableSelectLevelItem(memberBrowser.List);
            }
        }

        private void OnFilterPropertiesChanged(object sender, EventArgs e)
        {
            // Any change of search text or column re-applies the filter, using the column's
            // caption.
            memberBrowser.SetItemFilter(searchBar.FindText, searchBar.SelectedColumn.Caption);
        }

        private void OnStealFocusRequest(object sender, EventArgs e)
        {
            memberBrowser.Focus();
        }

        /// <summary>
        /// Keeps the search bar's discard button enabled only while the browser is in filter mode.
        /// </summary>
        private void OnMemberBrowserFilterModeChanged(object sender, EventArgs e)
        {
            searchBar.EnableDiscardButton(memberBrowser.IsFilterMode);
        }

        #endregion Event Handlers

        #region Initialize Dialog Functions

        /// <summary>
        /// Relational lists cannot use children, descendants, level or range-over-levels. The
        /// context items with those tags are disabled, and the rest keep the enabled state
        /// EnableAllMenuItems gave them.
        /// </summary>
        private void DisableMenuItemsRelational(IList list)
        {
            foreach (ToolStripItem item in toolStripItems)
            {
                switch ((SelectionType)item.Tag)
                {
                    case SelectionType.ChildrenOf:
                    case SelectionType.Descendants:
                    case SelectionType.Level:
                    case SelectionType.RangeOverLevels:
                        item.Enabled = false;
                        break;
                    case SelectionType.MemberSelection:
                    case SelectionType.DescendantsOf:
                    case SelectionType.DescendantsWith:
                    case SelectionType.RangeOnLevel:
                        break;
                    default:
                        break;
                }
            }
            // Toolbar drop-downs carry the tags ChildrenOf, Level or RangeOnLevel. The first two
            // are disabled whole, while the range drop-down stays enabled with only its
            // range-over-levels sub-item disabled. tsSearch is a plain button, and like the
            // separator it is skipped by the cast.
            foreach (ToolStripItem btn in tsMemberBrowser.Items)
            {
                ToolStripDropDownButton ddbtn = btn as ToolStripDropDownButton;
                if (ddbtn != null)
                {
                    switch ((SelectionType)btn.Tag)
                    {
                        case SelectionType.ChildrenOf:
                        case SelectionType.Descendants:
                        case SelectionType.Level:
                        case SelectionType.RangeOverLevels:
                            ddbtn.Enabled = false;
                            break;
                        case SelectionType.MemberSelection:
                        case SelectionType.DescendantsOf:
                        case SelectionType.DescendantsWith:
                            break;
                        case SelectionType.RangeOnLevel:
                            foreach (ToolStripMenuItem item in ddbtn.DropDownItems)
                            {
                                if ((SelectionType)item.Tag == SelectionType.RangeOverLevels)
                                {
                                    item.Enabled = false;
                                    break;
                                }
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Custom lists lose only level selection: the first context item tagged Level and the
        /// first toolbar drop-down tagged Level are disabled.
        /// </summary>
        private void DisableMenuItemsCustom(IList list)
        {
            foreach (ToolStripItem item in toolStripItems)
            {
                if ((SelectionType)item.Tag == SelectionType.Level)
                {
                    item.Enabled = false;
                    break;
                }
            }
            foreach (ToolStripItem btn in tsMemberBrowser.Items)
            {
                ToolStripDropDownButton ddbtn = btn as ToolStripDropDownButton;
                if (ddbtn != null && (SelectionType) btn.Tag == SelectionType.Level)
                {
                    ddbtn.Enabled = false;
                    break;
                }
            }
        }

        /// <summary>
        /// Everything is re-enabled first so rules from an earlier list type do not linger. The
        /// relational rules win when both flags are set, and other list types keep every command. A
        /// null list leaves the current state unchanged.
        /// </summary>
        private void DisableMenuItems(IList list)
        {
            if (list != null)
            {
                EnableAllMenuItems();
                if ((list.Type & ListTypes.Relational) == ListTypes.Relational)
                {
                    DisableMenuItemsRelational(list);
                }
                else
                {
                    if ((list.Type & ListTypes.Custom) == ListTypes.Custom)
                    {
                        DisableMenuItemsCustom(list);
                    }
                }
            }
        }

        /// <summary>
        /// Disables the context items and the toolbar drop-downs; tsSearch stays usable because it
        /// is not a drop-down button.
        /// </summary>
        private void DisableAllMenuItems()
        {
            foreach (ToolStripItem item in toolStripItems)
            {
                item.Enabled = false;
            }
            foreach (ToolStripItem btn in tsMemberBrowser.Items)
            {
                ToolStripDropDownButton ddbtn = btn as ToolStripDropDownButton;
                if (ddbtn != null)
                {
                    ddbtn.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Re-enables only the level drop-down, and only for lists that have the Olap type flag.
        /// </summary>
        private void EnableSelectLevelItem(IList list)
        {
            if (list != null && (list.Type & ListTypes.Olap) == ListTypes.Olap)
            {
                foreach (ToolStripItem btn in tsMemberBrowser.Items)
                {
                    ToolStripDropDownButton ddbtn = btn as ToolStripDropDownButton;
                    if (ddbtn != null && (SelectionType)btn.Tag == SelectionType.Level)
                    {
                        ddbtn.Enabled = true;
                        break;
                    }
                }
            }
        }

        private void EnableAllMenuItems()
        {
            foreach (ToolStripItem item in toolStripItems)
            {
                item.Enabled = true;
            }
            foreach (ToolStripItem btn in tsMemberBrowser.Items)
            {
                ToolStripDropDownButton ddbtn = btn as ToolStripDropDownButton;
                if (ddbtn != null)
                {
                    ddbtn.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Range-on-level is disabled only when the first and last selected nodes sit on different
        /// levels, for example levels 2 and 3. It stays enabled when they share a level or when
        /// either end is missing.
        /// </summary>
        private void UpdateToolStripMenuItems()
        {
            DatabaseObjectModel.MemberData memberDataFrom = null;
            GetFirstSelectedMember(memberBrowser.Document.ListViewDocument.RootNode.GetChilds(false), ref memberDataFrom);
            DatabaseObjectModel.MemberData memberDataTo = null;
            GetLastSelectedMember(memberBrowser.Document.ListViewDocument.RootNode.GetChilds(false), ref memberDataTo);
            if (memberDataFrom != null && memberDataTo != null
                && (memberDataFrom.LevelNumber != memberDataTo.LevelNumber))
            {
                SetRangeOnLevelEnabled(false);
            }
            else
            {
                SetRangeOnLevelEnabled(true);
            }
        }

        /// <summary>
        /// Sets the first context item tagged RangeOnLevel and the range-on-level sub-item inside
        /// the range toolbar drop-down; the drop-down button itself is left as it is.
        /// </summary>
        private void SetRangeOnLevelEnabled(bool enabled)
        {
            foreach (ToolStripItem item in toolStripItems)
            {
                if (item != null && item.Tag != null && (SelectionType) item.Tag == SelectionType.RangeOnLevel)
                {
                    item.Enabled = enabled;
                    break;
                }
            }

            foreach (ToolStripItem btn in tsMemberBrowser.Items)
            {
                ToolStripDropDownButton ddbtn = btn as ToolStripDropDownButton;
                if (ddbtn != null && (SelectionType) ddbtn.Tag == SelectionType.RangeOnLevel)
                {
                    foreach (ToolStripMenuItem mi in ddbtn.DropDownItems)
                    {
                        if ((SelectionType) mi.Tag == SelectionType.RangeOnLevel)
                        {
                            mi.Enabled = enabled;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Wraps a unique name as the TypedString value with the display caption attached; every
        /// selection built here uses it.
        /// </summary>
        private TypedString GetTypedString(String uniqueName, String caption)
        {
            TypedString ms = new TypedString(uniqueName);
            ms.Caption = caption;
            return ms;
        }

        /// <summary>
        /// Each browser command exists twice, as a context menu item and as a toolbar drop-down
        /// entry, with the same text, image index and SelectionType tag, so the enable helpers can
        /// match both by tag. Tags are stored as int values of SelectionType.
        /// </summary>
        private void InitializeMemberBrowser(IApplicationContext appContext, IList list)
        {
            //
            // Add the toolstrip impagelist to the Page's Toolstrips.
            ToolStripImageListAssigner.AssignImageListSingleton(tsMemberBrowser);

            //
            // Add context menu items.
            //
            ToolStripMenuItem item = new ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_CHILDREN;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_CHILDREN;
            item.ImageIndex = 225;
            item.Tag = (int)SelectionType.ChildrenOf;
            item.Click += new EventHandler(OnAddChildrenOf);
            toolStripItems.Add(item);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_DESCENDANTS;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_DESCENDANTS;
            item.ImageIndex = 190;
            item.Tag = (int)SelectionType.Descendants;
            item.Click += new System.EventHandler(this.OnSelectDescendants);
            toolStripItems.Add(item);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_LEVEL;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_LEVEL;
            item.ImageIndex = 187;
            item.Tag = (int)SelectionType.Level;
            item.Click += new System.EventHandler(this.OnSelectLevels);
            toolStripItems.Add(item);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE;
            item.ImageIndex = 401;
            item.Tag = (int)SelectionType.RangeOnLevel;
            item.Click += new System.EventHandler(this.OnAddRangeOnLevel);
            toolStripItems.Add(item);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE_OVER_LEVELS;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE_OVER_LEVELS;
            item.ImageIndex = 402;
            item.Tag = (int)SelectionType.RangeOverLevels;
            item.Click += new System.EventHandler(this.OnAddRangeOverLevels);
            toolStripItems.Add(item);

            //
            // Add 'select children' toolstrip button.
            //
            ToolStripDropDownButton ddBtn = new ToolStripDropDownButton();
            ddBtn.Text = "";
            ddBtn.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_CHILDREN;
            ddBtn.ImageIndex = 225;
            ddBtn.Tag = (int)SelectionType.ChildrenOf;
            tsMemberBrowser.Items.Add(ddBtn);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_CHILDREN;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_CHILDREN;
            item.ImageIndex = 225;
            item.Tag = (int)SelectionType.ChildrenOf;
            item.Click += new System.EventHandler(this.OnAddChildrenOf);
            ddBtn.DropDownItems.Add(item);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_DESCENDANTS;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_DESCENDANTS;
            item.ImageIndex = 190;
            item.Tag = (int)SelectionType.Descendants;
            item.Click += new System.EventHandler(this.OnSelectDescendants);
            ddBtn.DropDownItems.Add(item);
            // Runs after the item is added, so Owner is the drop-down menu and its entries get the
            // same image list as the toolbar.
            ToolStripImageListAssigner.AssignImageListSingleton(item.Owner);

            //
            // Add 'select level' toolstrip button.
            //
            tsddLevels = new System.Windows.Forms.ToolStripDropDownButton();
            tsddLevels.Text = "";
            tsddLevels.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_LEVEL;
            tsddLevels.ImageIndex = 187;
            tsddLevels.Tag = (int)SelectionType.Level;
            tsMemberBrowser.Items.Add(tsddLevels);

            IOlapList olapList = list as IOlapList;
            if (olapList != null)
            {
                // Level entries are built only for OLAP lists whose calculated hierarchy has
                // levels; otherwise the level drop-down stays empty.
                IHierarchy hie = olapList.GetCalcedHierarchy();
                if (hie != null && hie.Levels != null)
                {
                    tsddLevels.DropDownItems.Clear();
                    foreach (ILevel level in olapList.GetCalcedHierarchy().Levels)
                    {
                        // Entry text is the display name plus cardinality, so a level named Year
                        // with cardinality 5 reads "Year (5)".
                        ToolStripItem menuItem = tsddLevels.DropDownItems.Add(level.DisplayName + " (" + level.Cardinality.ToString() + ")");
                        // The drop-down menu gets the image list once, when the first entry finds
                        // it missing.
                        if (menuItem.Owner.ImageList == null)
                        {
                            ToolStripImageListAssigner.AssignImageListSingleton(menuItem.Owner);
                        }
                        // The ILevel is kept in Tag; OnLevelClicked, OnSelectLevels,
                        // RemoveSelection and LoadMemberSelection all read it back from there.
                        menuItem.Tag = level;
                        menuItem.Click += new EventHandler(OnLevelClicked);
                        menuItem.ImageIndex = (int)GetLevelIcon(level);
                    }
                }
            }

            //
            // Add 'select range' toolstrip button.
            //
            ddBtn = new System.Windows.Forms.ToolStripDropDownButton();
            ddBtn.Text = "";
            ddBtn.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE;
            ddBtn.ImageIndex = 401;
            ddBtn.Tag = (int)SelectionType.RangeOnLevel;
            // Clicking the range drop-down button refreshes range-on-level's enabled state through
            // OnToolStripMenuItemRange.
            ddBtn.Click += new EventHandler(OnToolStripMenuItemRange);
            tsMemberBrowser.Items.Add(ddBtn);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE;
            item.ImageIndex = 401;
            item.Tag = (int)SelectionType.RangeOnLevel;
            item.Click += new System.EventHandler(this.OnAddRangeOnLevel);
            ddBtn.DropDownItems.Add(item);

            item = new System.Windows.Forms.ToolStripMenuItem();
            item.Text = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE_OVER_LEVELS;
            item.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SELECT_RANGE_OVER_LEVELS;
            item.ImageIndex = 402;
            item.Tag = (int)SelectionType.RangeOverLevels;
            item.Click += new System.EventHandler(this.OnAddRangeOverLevels);
            ddBtn.DropDownItems.Add(item);
            ToolStripImageListAssigner.AssignImageListSingleton(item.Owner);

            //
            // Add separator.
            //
            this.tsMemberBrowser.Items.Add(new System.Windows.Forms.ToolStripSeparator());

            //
            // Add 'search' toolstrip button.
            //
            tsSearch = new System.Windows.Forms.ToolStripButton();
            tsSearch.Text = "";
            tsSearch.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_SEARCH;
            tsSearch.ImageIndex = 38;
            // CheckOnClick makes the button toggle itself before OnShowSearchToolbar reads
            // Checked.
            tsSearch.CheckOnClick = true;
            tsSearch.Click += new System.EventHandler(this.OnShowSearchToolbar);
            tsMemberBrowser.Items.Add(tsSearch);

            //
            // Add event handlers.
            //
            this.memberBrowser.ApplicationContext = appContext;
            this.memberBrowser.List = list;
            // List events are subscribed only when a list was passed in.
            if (list != null)
            {
                this.memberBrowser.List.Refreshed += new EventHandler<EventArgs>(OnEventListRefreshed);
                this.memberBrowser.List.Updated += new EventHandler<EventArgs>(OnEventListUpdated);
            }

            // Enables extended multi-selection for the browser document's check boxes.
            this.memberBrowser.Document.CheckboxSelectionMode = SelectionMode.MultiExtended;
            this.memberBrowser.Enabled = true;
            this.searchBar.EnableDiscardButton(this.memberBrowser.IsFilterMode);
            this.searchBar.FindOperationRequested += new EventHandler<FindOperationEventArgs>(OnFindOperationRequested);
            this.searchBar.FindTextChanged += new EventHandler<EventArgs>(OnFilterPropertiesChanged);
            this.searchBar.SelectedColumnChanged += new EventHandler<EventArgs>(OnFilterPropertiesChanged);
            this.searchBar.StealFocusRequest += new EventHandler<EventArgs>(OnStealFocusRequest);

            // Commands start disabled until the browser's active item changes; level selection is
            // the exception for OLAP lists.
            DisableAllMenuItems();
            EnableSelectLevelItem(list);
        }

        /// <summary>
        /// Builds the selections toolbar and binds the tree document. The add order of the two
        /// buttons is relied on by DisableButtonsOfToolStripSelection, which reads them by index.
        /// </summary>
        private void InitializeSelections()
        {
            ImageList imageList = Torvodex.Reporting.Controls.ImageManager.Singleton.ImageList;

            //
            // Add the toolstrip impagelist to the Page's Toolstrips.
            ToolStripImageListAssigner.AssignImageListSingleton(tsSelections);

            //
            // Add 'delete member selection' toolstrip button.
            //
            ToolStripButton tsDelete = new System.Windows.Forms.ToolStripButton();
            tsDelete.Text = "";
            tsDelete.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_STRUCTURE_SELECTION_DELETE;
            tsDelete.ImageIndex = 464;
            tsDelete.Click += new EventHandler(OnDeleteMembersSelection);
            tsSelections.Items.Add(tsDelete);

            tsDelete = new System.Windows.Forms.ToolStripButton();
            tsDelete.Text = "";
            tsDelete.ToolTipText = Resources.Strings.TOOLBAR_TOOLTIP_STRUCTURE_SELECTION_DELETE_ALL;
            tsDelete.ImageIndex = 463;
            tsDelete.Click += new EventHandler(OnDeleteAllMembersSelection);
            tsSelections.Items.Add(tsDelete);

            listDocTree = new ListDocTree(DocDataMode.Sender, 0);
            listDocTree.NodeEditMode = EditMode.CanEditLabelExt;
            // The tree view uses the shared image manager list for both its toolbar and its node
            // icons.
            listViewTree.MenuToolbarImageList = imageList;
            listViewTree.IconImageList = imageList;
            listViewTree.UsedDocument = listDocTree;
            listViewTree.TreeLinesForRootItem = false;
            listViewTree.InitialIndent = 5;
            // The tree is empty here, so both delete buttons start disabled.
            DisableButtonsOfToolStripSelection();
        }

        /// <summary>
        /// The provider is attached to this form and blinks every 500 milliseconds, but only when
        /// the error text changes.
        /// </summary>
        private void InitializeErrorProvider()
        {
            epSelections = new ErrorProvider(this);
            epSelections.BlinkRate = 500;
            epSelections.BlinkStyle = ErrorBlinkStyle.BlinkIfDifferentError;
        }

        #endregion Initialize Dialog Functions

        #region Selections Logic

        /// <summary>
        /// Decides whether an equivalent selection is already in the collection. Names are compared
        /// without regard to case, so "[A].[b]" equals "[a].[B]". Single-name types match on
        /// UniqueName, while range types match only when both ends agree, so A to B and B to A are
        /// different. Entries of different types never match each other.
        /// </summary>
        private bool IsSelectionAdded(Selection newSelection)
        {
            //
            // The members selection is invalid if it was already added in the members selections collection.
            foreach (Selection selection in membersSelection.Selections)
            {
                switch (newSelection.SelectionType)
                {
                    case SelectionType.MemberSelection:
                        if (selection.SelectionType == SelectionType.MemberSelection)
                        {
                            if (String.Compare(newSelection.UniqueName.Value, selection.UniqueName.Value, true) == 0)
                            {
                                return true;
                            }
                        }
                        break;
                    case SelectionType.Descendants:
                        if (selection.SelectionType == SelectionType.Descendants)
                        {
                            if (String.Compare(newSelection.UniqueName.Value, selection.UniqueName.Value, true) == 0)
                            {
                                return true;
                            }
                        }
                        break;
                    case SelectionType.ChildrenOf:
                        if (selection.SelectionType == SelectionType.ChildrenOf)
                        {
                            if (String.Compare(newSelection.UniqueName.Value, selection.UniqueName.Value, true) == 0)
                            {
                                return true;
                            }
                        }
                        break;
                    case SelectionType.Level:
                        if (selection.SelectionType == SelectionType.Level)
                        {
                            if (String.Compare(newSelection.UniqueName.Value, selection.UniqueName.Value, true) == 0)
                            {
                                return true;
                            }
                        }
                        break;
                    case SelectionType.RangeOnLevel:
                        if (selection.SelectionType == SelectionType.RangeOnLevel)
                        {
                            if (String.Compare(((newSelection as RangeBase).From.MemberUName.Value),
                                ((selection as RangeBase).From.MemberUName.Value), true) == 0 &&
                                String.Compare(((newSelection as RangeBase).To.MemberUName.Value),
                                ((selection as RangeBase).To.MemberUName.Value), true) == 0)
                            {
                                return true;
                            }
                        }
                        break;
                    case SelectionType.RangeOverLevels:
                        if (selection.SelectionType == SelectionType.RangeOverLevels)
                        {
                            if (String.Compare(((newSelection as RangeBase).From.MemberUName.Value),
                                ((selection as RangeBase).From.MemberUName.Value), true) == 0 &&
                                String.Compare(((newSelection as RangeBase).To.MemberUName.Value),
                                ((selection as RangeBase).To.MemberUName.Value), true) == 0)
                            {
                                return true;
                            }
                        }
                        break;
                    // DescendantsOf, DescendantsWith and Comment selections are never treated as
                    // duplicates.
                    case SelectionType.DescendantsOf:
                        break;
                    case SelectionType.DescendantsWith:
                        break;
                    case SelectionType.Comment:
                        break;
                    default:
                        break;
                }
            }
            return false;
        }

        /// <summary>
        /// Clears the empty-selection error, then adds the selection only if it is new: first as a
        /// tree node, then to the collection. Duplicates are dropped without notice.
        /// </summary>
        private void AddSelection(Selection selection)
        {
            epSelections.Clear();
            if (!IsSelectionAdded(selection))
            {
                AddSelectionToListDocTree(selection);
                this.membersSelection.Selections.Add(selection);
                DisableButtonsOfToolStripSelection();
            }
        }

        /// <summary>
        /// The node item receives the calculated hierarchy's levels for OLAP lists and null
        /// otherwise. The new node is returned so LoadMemberSelection can attach errors to it.
        /// </summary>
        private ITreeNode AddSelectionToListDocTree(Selection selection)
        {
            IOlapList olapList = memberBrowser.List as IOlapList;
            ILevels levels = null;
            if (olapList != null)
            {
                IHierarchy hie = olapList.GetCalcedHierarchy();
                if (hie != null && hie.Levels != null)
                {
                    levels = hie.Levels;
                }
            }
            MembersSelectionItem item = new MembersSelectionItem(selection, levels);
            return listDocTree.RootNode.AddChild(item);
        }

        private void AddCheckedMember(DatabaseObjectModel.MemberData member)
        {
            // Adding a member that is already remembered is skipped, so a repeated check does not
            // throw on the duplicate key.
            if (!checkedMembers.ContainsKey(member.UniqueName))
            {
                checkedMembers.Add(member.UniqueName, member);
            }
        }

        private void RemoveCheckedMember(string uniqueName)
        {
            checkedMembers.Remove(uniqueName);
        }

        /// <summary>
        /// Walks the root's GetChilds(false) collection and removes only the first node whose
        /// selection matches both type and unique name. It does not touch browser checks or level
        /// items; the callers handle those themselves.
        /// </summary>
        private void RemoveMembersSelection(String uniqueName, SelectionType type)
        {
            foreach (ITreeNode node in this.listDocTree.RootNode.GetChilds(false))
            {
                Selection selection = node.UserData as Selection;
                if (selection != null && selection.SelectionType == type && selection.UniqueName == uniqueName)
                {
                    listDocTree.RemoveNode(node.ID, false);
                    membersSelection.Selections.Remove(selection);
                    break;
                }
            }
            DisableButtonsOfToolStripSelection();
        }

        /// <summary>
        /// Undoes the browser side of one selection and drops it from the collection, without
        /// touching the tree. Callers either remove the node before calling or call after the tree
        /// view has already deleted it.
        /// </summary>
        private void RemoveSelection(Selection selection)
        {
            switch (selection.SelectionType)
            {
                case SelectionType.MemberSelection:
                    // A member selection also unchecks the browser item and forgets the remembered
                    // check, so a later reload does not re-check it.
                    memberBrowser.DeselectItems(new String[] { (String)selection.UniqueName });
                    RemoveCheckedMember((String)selection.UniqueName);
                    break;
                case SelectionType.Level:
                    // A level selection unchecks every level item whose ILevel has the same unique
                    // name. Other selection types have no browser state to undo.
                    foreach (ToolStripItem item in tsddLevels.DropDownItems)
                    {
                        ILevel level = item.Tag as ILevel;
                        if (level.UniqueName == selection.UniqueName)
                        {
                            ToolStripMenuItem menuItem = item as ToolStripDropDownItem as ToolStripMenuItem;
                            menuItem.Checked = false;
                        }
                    }
                    break;
            }
            this.membersSelection.Selections.Remove(selection);
        }

        /// <summary>
        /// Builds a ChildrenOf selection for the member and passes it to AddSelection, which skips
        /// it if the member already has one.
        /// </summary>
        private void AddChildrenOf(DatabaseObjectModel.MemberData parent)
        {
            Children children = new Children(GetTypedString(parent.UniqueName, parent.Caption));
            AddSelection(children);
        }

        /// <summary>
        /// Returns the hierarchy level with the given number, or null when the list is not an OLAP
        /// list, has no levels, or has no level with that number.
        /// </summary>
        private ILevel GetLevel(Int32 levelNumber)
        {
            IOlapList olapList = memberBrowser.List as IOlapList;
            if (olapList != null && olapList.Hierarchy != null && olapList.Hierarchy.Levels != null)
            {
                foreach (ILevel level in (memberBrowser.List as IOlapList).Hierarchy.Levels)
                {
                    if (levelNumber == level.Number)
                    {
                        return level;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// The descendants selection names the member, an empty level name and the Self flag.
        /// Duplicate checks compare only the member's unique name.
        /// </summary>
        private void AddDescendantsOf(DatabaseObjectModel.MemberData parent)
        {
            Descendants descendants = new Descendants(DescendantsType.Descendants, GetTypedString(parent.UniqueName, parent.Caption), new TypedString(""), DescendantsFlag.Self);
            AddSelection(descendants);
        }

        /// <summary>
        /// Depth-first search in tree order. A visible selected node is taken before its children
        /// are searched, while the children of a node that is not taken are searched. The result is
        /// written through member, which stops the walk once set. For a parent P that is selected,
        /// with a selected child C, the result is P.
        /// </summary>
        private void GetFirstSelectedMember(INodeCollection nodes, ref DatabaseObjectModel.MemberData member)
        {
            foreach (ITreeNode node in nodes)
            {
                if (node.Visible && node.Selected)
                {
                    member = (node.UserData as Controls.MemberBrowserDocumentBase.Member).ConvertToMemberData();
                }
                else
                {
                    GetFirstSelectedMember(node.GetChilds(false), ref member);
                }
                if (member != null)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Mirror of GetFirstSelectedMember: siblings are scanned from last to first and children
        /// before their parent, giving the last selected visible node in tree order. For the same P
        /// and C, the result is C, so a range runs from P to C.
        /// </summary>
        private void GetLastSelectedMember(INodeCollection nodes, ref DatabaseObjectModel.MemberData member)
        {
            Int32 i = nodes.Count;
            while (i > 0)
            {
                i--;

                if (nodes[i].GetChilds(false).Count > 0)
                {
                    GetLastSelectedMember(nodes[i].GetChilds(false), ref member);
                }

                if (member == null)
                {
                    if (nodes[i].Visible && nodes[i].Selected)
                    {
                        member = ((nodes[i] as ITreeNode).UserData as Controls.MemberBrowserDocumentBase.Member).ConvertToMemberData();
                    }
                }
                if (member != null)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Same reverse walk, but a node qualifies only if it is visible, selected and on the given
        /// level number; children are searched whether or not their parent qualifies.
        /// </summary>
        private void GetLastSelectedMemberOnLevel(INodeCollection nodes, Int32 levelNumber, ref DatabaseObjectModel.MemberData member)
        {
            Int32 i = nodes.Count;
            while (i > 0)
            {
                i--;

                if (nodes[i].GetChilds(false).Count > 0)
                {
                    GetLastSelectedMemberOnLevel(nodes[i].GetChilds(false), levelNumber, ref member);
                }

                if (member == null)
                {
                    if (nodes[i].Visible && nodes[i].Selected &&
                        ((nodes[i] as ITreeNode).UserData as Controls.MemberBrowserDocumentBase.Member).LevelNumber
                        == levelNumber)
                    {
                        member = ((nodes[i] as ITreeNode).UserData as Controls.MemberBrowserDocumentBase.Member).ConvertToMemberData();
                    }
                }
                if (member != null)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Both ends become TypedStrings carrying captions. Any type other than RangeOnLevel
        /// produces a RangeOverLevels selection, and AddSelection drops the range if an identical
        /// one exists.
        /// </summary>
        private void AddRange(SelectionType type, DatabaseObjectModel.MemberData fromMember, DatabaseObjectModel.MemberData toMember)
        {
            Selection selection = null;
            TypedString from = GetTypedString(fromMember.UniqueName, fromMember.Caption);
            TypedString to = GetTypedString(toMember.UniqueName, toMember.Caption);

            if (type == SelectionType.RangeOnLevel)
            {
                selection = new Torvodex.List.Executor.ListObjectModel.RangeOnLevel(from, to);
            }
            else
            {
                selection = new Torvodex.List.Executor.ListObjectModel.RangeOverLevels(from, to);
            }
            AddSelection(selection);
        }

        #endregion Logic for selections

        #region Logic for Members Browser

        /// <summary>
        /// Returns an array built from the remembered checked members, in the dictionary's value
        /// order.
        /// </summary>
        private DatabaseObjectModel.MemberData[] CheckedMembers
        {
            get
            {
                DatabaseObjectModel.MemberData[] members = new DatabaseObjectModel.MemberData[checkedMembers.Count];
                checkedMembers.Values.CopyTo(members, 0);
                return members;
            }
        }

        /// <summary>
        /// Reloads the browser and then re-checks the remembered members, so the browser check
        /// boxes match the member selections.
        /// </summary>
        private void ReloadMemberBrowser()
        {
            memberBrowser.Reload();
            memberBrowser.CheckMembers(this.CheckedMembers);
        }

        /// <summary>
        /// Clears remembered checks, every root node of the tree and every level check.
        /// membersSelection.Selections itself is left untouched for the caller to replace or
        /// reload.
        /// </summary>
        private void ClearSelectedMembers()
        {
            checkedMembers.Clear();
            foreach (ITreeNode node in this.listDocTree.RootNode.GetChilds(false))
            {
                listDocTree.RemoveNode(node.ID, false);
            }
            foreach (ToolStripItem item in tsddLevels.DropDownItems)
            {
                ToolStripMenuItem menuItem = item as ToolStripDropDownItem as ToolStripMenuItem;
                menuItem.Checked = false;
            }
            DisableButtonsOfToolStripSelection();
        }

        /// <summary>
        /// Selects the item in the browser before reading the visible members, so the browser
        /// selection changes as a side effect. It returns the visible member with exactly this
        /// unique name, or null.
        /// </summary>
        private DatabaseObjectModel.MemberData GetMemberData(string uniqueName)
        {
            memberBrowser.SelectItems(new string[] { uniqueName });
            DatabaseObjectModel.MemberData[] members = memberBrowser.GetAllVisibleMembers();
            foreach (DatabaseObjectModel.MemberData member in members)
            {
                if (member.UniqueName == uniqueName)
                {
                    return member;
                }
            }
            return null;
        }

        #endregion Logic for Members Browser

        #region Logic for Error Provider

        /// <summary>
        /// Attaches an error with code 0 to a tree node; nodes that report HasErrors keep OK from
        /// closing the dialog. Types with no case here still get an error, with an empty message.
        /// </summary>
        private static void AddErrorProvider(ITreeNode node, SelectionType type)
        {            
            string message = String.Empty;
            switch (type)
            {
                case SelectionType.MemberSelection:
                    message = Torvodex.Reporting.Forms.Resources.Strings.MEMBERS_SELECTION_INVALID_MEMBER;
                    break;
                case SelectionType.Level:
                    message = Torvodex.Reporting.Forms.Resources.Strings.MEMBERS_SELECTION_INVALID_LEVEL;
                    break;
                case SelectionType.Descendants:
                case SelectionType.ChildrenOf:
                case SelectionType.RangeOnLevel:
                case SelectionType.RangeOverLevels:
                    message = Torvodex.Reporting.Forms.Resources.Strings.MEMBERS_SELECTION_INVALID_MEMBER;
                    break;
                case SelectionType.DescendantsOf:
                    break;
                case SelectionType.DescendantsWith:
                    break;
                case SelectionType.Comment:
                    break;
                default:
                    break;
            }

            (node as ITreeNodeExt2).AddError(0, message);
        }

        /// <summary>
        /// Looks up the cache first; otherwise it finds the level by unique name without regard to
        /// case. Only a display name that differs from the unique name is cached and returned.
        /// Otherwise the unique name itself comes back uncached, and the next call scans the levels
        /// again.
        /// </summary>
        private String GetLevelCaption(String uniqueName)
        {
            String caption = uniqueName;
            if (uniqueNamesToNames.ContainsKey(uniqueName))
            {
                return uniqueNamesToNames[uniqueName];
            }

            IOlapList olapList = memberBrowser.List as IOlapList;
            if (olapList != null)
            {
                IHierarchy hierarchy = olapList.GetCalcedHierarchy();
                if (hierarchy != null && hierarchy.Levels != null)
                {
                    foreach (ILevel level in hierarchy.Levels)
                    {
                        if (String.Compare(level.UniqueName, uniqueName, true) == 0 &&
                            String.Compare(level.UniqueName, level.DisplayName, true) != 0)
                        {
                            caption = level.DisplayName;
                            uniqueNamesToNames.Add(uniqueName, level.DisplayName);
                            break;
                        }
                    }
                }
            }
            return caption;
        }

        /// <summary>
        /// Asks the calculated hierarchy for the caption when the list is an OLAP list with levels.
        /// The answer is cached only if it differs from the unique name without regard to case, but
        /// it is returned either way.
        /// </summary>
        private String GetMemberCaption(String uniqueName)
        {
            String caption = uniqueName;
            if (uniqueNamesToNames.ContainsKey(uniqueName))
            {
                return uniqueNamesToNames[uniqueName];
            }

            IOlapList olapList = memberBrowser.List as IOlapList;
            if (olapList != null)
            {
                IHierarchy hierarchy = olapList.GetCalcedHierarchy();
                if (hierarchy != null && hierarchy.Levels != null)
                {
                    caption = hierarchy.GetMemberCaption(uniqueName);
                    if (String.Compare(uniqueName, caption, true) != 0)
                    {
                        uniqueNamesToNames.Add(uniqueName, caption);
                    }
                }
            }
            return caption;
        }

        /// <summary>
        /// Fills in display captions for selections whose caption is still identical to the value,
        /// such as selections stored without a friendly name; entries that already have a different
        /// caption are kept. Member-based names, range ends and the descendants level name all go
        /// through GetMemberCaption, while level selections use GetLevelCaption.
        /// </summary>
        private void LoadCaptions()
        {
            if (membersSelection != null && membersSelection.Selections != null)
            {
                foreach (Selection selection in membersSelection.Selections)
                {
                    switch (selection.SelectionType)
                    {
                        case SelectionType.MemberSelection:
                        case SelectionType.ChildrenOf:
                            if (String.Compare(selection.UniqueName.Caption, selection.UniqueName.Value) == 0)
                            {
                                selection.UniqueName.Caption = GetMemberCaption(selection.UniqueName.Value);
                            }
                            break;
                        case SelectionType.Level:
                            if (String.Compare(selection.UniqueName.Caption, selection.UniqueName.Value) == 0)
                            {
                                selection.UniqueName.Caption = GetLevelCaption(selection.UniqueName.Value);
                            }
                            break;
                        case SelectionType.RangeOnLevel:
                            RangeOnLevel rangeOnLevel = selection as RangeOnLevel;
                            if (String.Compare(rangeOnLevel.From.MemberUName.Caption, rangeOnLevel.From.MemberUName.Value) == 0)
                            {
                                rangeOnLevel.From.MemberUName.Caption = GetMemberCaption(rangeOnLevel.From.MemberUName.Value);
                            }
                            if (String.Compare(rangeOnLevel.To.MemberUName.Caption, rangeOnLevel.To.MemberUName.Value) == 0)
                            {
                                rangeOnLevel.To.MemberUName.Caption = GetMemberCaption(rangeOnLevel.To.MemberUName.Value);
                            }
                            break;
                        case SelectionType.RangeOverLevels:
                            RangeOverLevels rangeOverLevels = selection as RangeOverLevels;
                            if (String.Compare(rangeOverLevels.From.MemberUName.Caption, rangeOverLevels.From.MemberUName.Value) == 0)
                            {
                                rangeOverLevels.From.MemberUName.Caption = GetMemberCaption(rangeOverLevels.From.MemberUName.Value);
                            }
                            if (String.Compare(rangeOverLevels.To.MemberUName.Caption, rangeOverLevels.To.MemberUName.Value) == 0)
                            {
                                rangeOverLevels.To.MemberUName.Caption = GetMemberCaption(rangeOverLevels.To.MemberUName.Value);
                            }
                            break;
                        case SelectionType.Descendants:
                            Descendants descendants = selection as Descendants;
                            if (String.Compare(descendants.UniqueName.Caption, descendants.UniqueName.Value) == 0)
                            {
                                descendants.UniqueName.Caption = GetMemberCaption(descendants.UniqueName.Value);
                            }
                            if (String.Compare(descendants.LevelUName.Caption, descendants.LevelUName.Value) == 0)
                            {
                                descendants.LevelUName.Caption = GetMemberCaption(descendants.LevelUName.Value);
                            }
                            break;
                        case SelectionType.DescendantsOf:
                            break;
                        case SelectionType.DescendantsWith:
                            break;
                        case SelectionType.Comment:
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds all dialog state from the given collection. It clears the tree, level checks
        /// and remembered checks, fills captions, validates every referenced member name in one
        /// call, and then re-adds a node per selection, marking unresolved ones with errors. Nodes
        /// are added directly rather than through AddSelection, so no duplicate filtering happens
        /// and the collection is not appended again.
        /// </summary>
        private void LoadMemberSelection(StructureSelection membersSelection)
        {
            ClearSelectedMembers();
            if (membersSelection != null && membersSelection.Selections != null)
            {
                LoadCaptions();
                // Collects the member names that need validation: the member of member, children
                // and descendants selections, and both ends of range selections. Levels are
                // checked later against the level drop-down instead.
                List<String> members = new List<String>();
                foreach (Selection selection in membersSelection.Selections)
                {
                    switch (selection.SelectionType)
                    {
                        case SelectionType.MemberSelection:
                            members.Add(selection.UniqueName);
                            break;
                        case SelectionType.ChildrenOf:
                            members.Add(selection.UniqueName);
                            break;
                        case SelectionType.Descendants:
                            members.Add(selection.UniqueName);
                            break;
                        case SelectionType.RangeOnLevel:
                            members.Add(((RangeOnLevel)selection).From.MemberUName);
                            members.Add(((RangeOnLevel)selection).To.MemberUName);
                            break;
                        case SelectionType.RangeOverLevels:
                            members.Add(((RangeOverLevels)selection).From.MemberUName);
                            members.Add((((RangeOverLevels)selection).To.MemberUName));
                            break;
                        case SelectionType.Level:
                            break;
                        case SelectionType.DescendantsOf:
                            break;
                        case SelectionType.DescendantsWith:
                            break;
                        case SelectionType.Comment:
                            break;
                        default:
                            break;
                    }
                }
                // One validation call covers the distinct names, and this call requires the
                // browser to have a list. The exact-match lookups below use the returned names.
                List<String> validUniqueNames = memberBrowser.List.ValidateMembers(members.Distinct().ToList());
                foreach (Selection selection in membersSelection.Selections)
                {
                    ITreeNode node = AddSelectionToListDocTree(selection);
                    if (node != null)
                    {
                        DatabaseObjectModel.MemberData memberData = null;
                        switch (selection.SelectionType)
                        {
                            case SelectionType.Comment:
                            case SelectionType.DescendantsOf:
                            case SelectionType.DescendantsWith:
                                break;
                            case SelectionType.MemberSelection:
                                // A valid member is looked up among the browser's visible members
                                // and remembered as checked, so the final reload checks it in the
                                // browser.
                                if (validUniqueNames.FirstOrDefault(o => o == selection.UniqueName) != null)
                                {
                                    memberData = GetMemberData(selection.UniqueName);
                                    if (memberData == null)
                                    {
                                        // A valid member that is not found among the visible
                                        // members gets no error and is not remembered as checked.
                                        continue;
                                    }
                                    AddCheckedMember(memberData);
                                }
                                else
                                {
                                    AddErrorProvider(node, selection.SelectionType);
                                }
                                break;
                            case SelectionType.Level:
                                // A level selection is valid when a level drop-down item's ILevel
                                // has the same unique name; that item is checked, and otherwise
                                // the node is flagged.
                                bool found = false;
                                foreach (ToolStripItem item in tsddLevels.DropDownItems)
                                {
                                    ILevel level = item.Tag as ILevel;
                                    if (level.UniqueName == selection.UniqueName)
                                    {
                                        ToolStripMenuItem menuItem = item as ToolStripDropDownItem as ToolStripMenuItem;
                                        menuItem.Checked = true;
                                        found = true;
                                        break;
                                    }
                                }
                                if (found)
                                {
                                    continue;
                                }
                                else
                                {
                                    AddErrorProvider(node, selection.SelectionType);
                                }
                                break;
                            case SelectionType.ChildrenOf:
                                if (validUniqueNames.FirstOrDefault(o => o == selection.UniqueName) != null)
                                {
                                    continue;
                                }
                                else
                                {
                                    AddErrorProvider(node, selection.SelectionType);
                                }
                                break;
                            case SelectionType.Descendants:
                                if (validUniqueNames.FirstOrDefault(o => o == selection.UniqueName) != null)
                                {
                                    continue;
                                }
                                else
                                {
                                    AddErrorProvider(node, selection.SelectionType);
                                }
                                break;
                            case SelectionType.RangeOnLevel:
                                // A range is valid only when both its start and end names came
                                // back from validation; if either is missing, the node is flagged.
                                if (validUniqueNames.FirstOrDefault(o => o == (selection as RangeOnLevel).From.MemberUName)
                                    != null &&
                                    validUniqueNames.FirstOrDefault(o => o == (selection as RangeOnLevel).To.MemberUName)
                                    != null) {
                                    continue;
                                }
                                else
                                {
                                    AddErrorProvider(node, selection.SelectionType);
                                }
                                break;
                            case SelectionType.RangeOverLevels:
                                if (validUniqueNames.FirstOrDefault(o => o == (selection as RangeOverLevels).From.MemberUName)
                                    != null &&
                                    validUniqueNames.FirstOrDefault(o => o == (selection as RangeOverLevels).To.MemberUName)
                                    != null) {
                                    continue;
                                }
                                else
                                {
                                    AddErrorProvider(node, selection.SelectionType);
                                }
                                break;
                        }
                    }
                }
            }
            //
            // Call the Reload method after the selections were adding.
            ReloadMemberBrowser();
        }
        #endregion Logic for Error Provider

        #region Windows Form Designer generated code

        /// <summary>
        /// Disposes designer-created components when disposing, then defers to the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: OK and Cancel carry DialogResult values so clicking them closes the
        /// form. The browser's context menu, ActiveItemChanged, filter-mode and check events are
        /// wired to this form's handlers, and the tree view's NodeDeleted and SelectionChanged
        /// events keep the collection and delete buttons in step.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectElementsForm));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.tsMemberBrowser = new System.Windows.Forms.ToolStrip();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.memberBrowser = new Torvodex.Reporting.Controls.MemberBrowser();
            this.listViewTree = new Torvodex.ListControls.ListViewTree();
            this.tsSelections = new System.Windows.Forms.ToolStrip();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // tsMemberBrowser
            // 
            this.tsMemberBrowser.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            resources.ApplyResources(this.tsMemberBrowser, "tsMemberBrowser");
            this.tsMemberBrowser.Name = "tsMemberBrowser";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.memberBrowser);
            this.splitContainer1.Panel1.Controls.Add(this.tsMemberBrowser);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.listViewTree);
            this.splitContainer1.Panel2.Controls.Add(this.tsSelections);
            // 
            // memberBrowser
            // 
            this.memberBrowser.ActiveMembers = new string[0];
            this.memberBrowser.ApplicationContext = null;
            this.memberBrowser.CheckboxSelectionMode = true;
            this.memberBrowser.Cube = null;
            this.memberBrowser.CurrentOwner = default(MemberBrowserBase.TypesOfView);
            this.memberBrowser.CustomNodesPosition = CustomNodesPosition.Both;
            this.memberBrowser.CustomNodesSupport = null;
            this.memberBrowser.DiscardChanges = false;
            resources.ApplyResources(this.memberBrowser, "memberBrowser");
            this.memberBrowser.Hierarchy = null;
            this.memberBrowser.ItemFilter = null;
            this.memberBrowser.Level = null;
            this.memberBrowser.List = null;
            this.memberBrowser.MdxStatement = "";
            this.memberBrowser.Name = "memberBrowser";
            this.memberBrowser.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple;
            this.memberBrowser.SuspendReload = false;
            this.memberBrowser.UseDefaultContextMenu = false;
            this.memberBrowser.NodeContextMenuRequested += new System.EventHandler<Torvodex.Reporting.Controls.NodeContextMenuRequestedEventArgs>(this.memberBrowser_NodeContextMenuRequested);
            this.memberBrowser.ActiveItemChanged += new System.EventHandler(this.memberBrowser_SelectionChanged);
            this.memberBrowser.FilterModeChanged += new System.EventHandler(this.OnMemberBrowserFilterModeChanged);
            this.memberBrowser.CheckStateChanged += new System.EventHandler<Torvodex.Reporting.Controls.MemberCheckedEventArgs>(this.memberBrowser_CheckStateChanged);
            // 
            // listViewTree
            // 
            this.listViewTree.Caption = false;
            resources.ApplyResources(this.listViewTree, "listViewTree");
            this.listViewTree.FitLastColumn = true;
            this.listViewTree.FullRowSelect = true;
            this.listViewTree.Name = "listViewTree";
            this.listViewTree.NodeDeleted += new System.EventHandler<Torvodex.ListControls.ListControlEventArgs>(this.listViewTree_NodeDeleted);
            this.listViewTree.SelectionChanged += new System.EventHandler<Torvodex.ListControls.ListControlEventArgs>(this.listViewTree_SelectionChanged);
            // 
            // tsSelections
            // 
            this.tsSelections.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            resources.ApplyResources(this.tsSelections, "tsSelections");
            this.tsSelections.Name = "tsSelections";
            // 
            // SelectElementsForm
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SelectElementsForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion Windows Form Designer generated code
    }
}
