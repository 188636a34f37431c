/*
 * Lists the saved versions of one report or folder and rolls the object back to the version the
 * user selects. The constructor builds the list columns. A caller then runs one of the Initialize
 * overloads, which fill the list from History and set either report or folder; the button handlers
 * branch on which one is set. Get rolls back only the object itself, while the folder-only
 * recursive button also rolls back every nested folder and report to the selected version's time.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Torvodex.Common.Controls;
using AlnoLix.ObjectModel;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using Torvodex.ListControls;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;

using Torvodex.Common.Tools;
using Torvodex.onVision.Forms.Resources;

namespace Torvodex.onVision.Forms.Reporting
{
    /// <summary>
    /// View the object history and perform rollback
    /// </summary>
    public class ObjectHistoryForm : Form
    {
        private IApplicationContext appContext;
        private IFolder folder;
        private IReportBase report;

        private IContainer components;
        private Button buttonGet;
        private Button buttonClose;
        private Button buttonHelp;
        private ListViewBox lvHistory;
        private ListDocBox ldHistory;
        private Label labelHistory;
        private Label labelCommentFull;
        private Button buttonGetRecursive;
        private Label labelCommentCaption;

        /// <summary>
        /// Initializes the form
        /// </summary>
        /// <param name="context">Application context</param>
        public ObjectHistoryForm(IApplicationContext context)
        {
            appContext = context;
            InitializeComponent();
            // These five data columns back the five strings AddNode stores per row. The first list
            // column is labelled Version, and the four added columns are User, Date, Comment and
            // Action.
            ldHistory.AddDataColumn(1);
            ldHistory.AddDataColumn(2);
            ldHistory.AddDataColumn(3);
            ldHistory.AddDataColumn(4);
            ldHistory.AddDataColumn(5);
            lvHistory.UsedDocument = ldHistory;
            IColumnNode column = lvHistory.Columns[0];
            column.HeaderText = Strings.History_Label_Version;
            column.Width = 50;
            column.Active = true;
            column.ItemAlignment = HorizontalAlignment.Center;
            lvHistory.Columns.AddColumn(1, Strings.History_Label_User, 150);
            lvHistory.Columns.AddColumn(2, Strings.History_Label_Date, 120);
            lvHistory.Columns.AddColumn(3, Strings.History_Label_Comment, 200);
            lvHistory.Columns.AddColumn(4, Strings.History_Label_Action, 100);
            lvHistory.TreeLinesForRootItem = false;
        }

        /// <summary>
        /// Initializes the form
        /// </summary>
        /// <param name="_report">Report whose history is need to be shown</param>
        public void Initialize(IReportBase _report)
        {
            report = _report;
            foreach (IHistory history in report.History)
            {
                AddNode(history);
            }

            if (ldHistory.Count > 0)
            {
                // Starts with the first entry selected, so Get has a row to act on whenever the
                // list is not empty.
                ldHistory.SelectNode(ldHistory.RootNode[0].ID, true);
            }

            // Recursive rollback needs a folder, so it stays off for reports; Get is off when
            // there is no history.
            buttonGetRecursive.Enabled = false;
            buttonGet.Enabled = (report.History.Count > 0);
            // Text and labelHistory.Text are used as format strings, filled with the localized
            // name and the history count respectively.
            Text = string.Format(Text, report.LocalizedName);
            labelHistory.Text = string.Format(labelHistory.Text, report.History.Count);
        }

        /// <summary>
        /// Initializes the form
        /// </summary>
        /// <param name="_folder">Folder whose history is need to be shown</param>
        public void Initialize(IFolder _folder)
        {
            folder = _folder;
            foreach (IHistory history in folder.History)
            {
                AddNode(history);
            }

            if (ldHistory.Count > 0)
            {
                ldHistory.SelectNode(ldHistory.RootNode[0].ID, true);
            }

            // Unlike the report overload, recursive rollback is enabled here whenever the folder
            // has history.
            buttonGetRecursive.Enabled = (folder.History.Count > 0);
            buttonGet.Enabled = (folder.History.Count > 0);
            Text = string.Format(Text, folder.LocalizedName);
            labelHistory.Text = string.Format(labelHistory.Text, folder.History.Count);
        }

        /// <summary>
        /// Overrides Form.OnActivated
        /// </summary>
        /// <param name="e">Event arguments</param>
        protected override void OnActivated(EventArgs e)
        {
            base.OnActivated(e);
            lvHistory.Focus();
        }

        private void AddNode(IHistory history)
        {
            string[] data = new string[5];
            data[0] = history.User;
            // Time is shown as two-digit day, month and year, then 24-hour hours and minutes. An
            // action outside the four cases leaves the Action cell null.
            data[1] = history.Time.ToString("dd.MM.yy HH:mm");
            data[2] = history.Comment;
            switch (history.Action)
            {
                case HistoryActionType.Create:
                    data[3] = Strings.History_Action_Created; break;
                case HistoryActionType.Delete:
                    data[3] = Strings.History_Action_Deleted; break;
                case HistoryActionType.CheckIn:
                    data[3] = Strings.History_Action_CheckedIn; break;
                case HistoryActionType.Normal:
                    data[3] = Strings.History_Action_Normal; break;
            }
            data[4] = "";
            ((ldHistory.RootNode) as ITreeNodeExt).AddChild(history.Version.ToString(), data, false, 0, history);
        }

        private void buttonGet_Click(object sender, EventArgs e)
        {
            bool checkedOut = false;
            if (folder != null)
                checkedOut = (folder.CheckStatus == CheckStatus.Checkout);
            else
                checkedOut = (report.CheckStatus == CheckStatus.Checkout);
            // A checked-out object triggers a discard question first; answering No stops here,
            // before any rollback.
            if (checkedOut && appContext.Messages.Question(Strings.Question_History_DiscardCheckOut) == QuestionResult.No)
                return;

            bool result = false;
            // Rollback goes ahead only if the object alone could be checked out now; otherwise an
            // error is shown and the form stays open.
            if (folder != null)
                result = folder.CanCheckOut(CheckOutFlag.CurrentObjectOnly);
            else
                result = report.CanCheckOut(CheckOutFlag.CurrentObjectOnly);
            if (!result)
            {
                appContext.Messages.Error(Strings.Error_History_CannotCheckOut);
                return;
            }

            ITreeNodeCollection nodes = ldHistory.GetSelection();
            if (nodes.Count == 0)
                return;
            // Only the first selected row is used; its UserData is the IHistory that AddNode
            // stored.
            IHistory history = nodes[0].UserData as IHistory;
            try
            {
                history.Rollback();
            }
            catch (Exception ex)
            {
                // On failure the error is shown and the form stays open, so Close runs only after
                // a successful rollback.
                appContext.Messages.Error(Strings.Error_History_CannotRollback, ex);
                return;
            }

            Close();
        }

        private void buttonGetRecursive_Click(object sender, EventArgs e)
        {
            if (folder == null)
                return;

            // Checks the Checkout flag across the folder's whole subtree, then requires that a
            // recursive checkout is possible and that Edit permission covers the subtree. Each
            // failed check ends with a message.
            if (((folder.CheckStatusRecursive & CheckStatus.Checkout) == CheckStatus.Checkout) &&
                (appContext.Messages.Question(Strings.Question_History_DiscardCheckOut) == QuestionResult.No))
                return;
            if (!folder.CanCheckOut(CheckOutFlag.Recursive))
            {
                appContext.Messages.Error(Strings.Error_History_CannotCheckOut);
                return;
            }
            if ((folder.PermissionRecursive & RepositoryPermission.Edit) != RepositoryPermission.Edit)
            {
                appContext.Messages.Error(Strings.Error_History_NoPermissions);
                return;
            }

            ITreeNodeCollection nodes = ldHistory.GetSelection();
            if (nodes.Count == 0)
                return;
            IHistory history = nodes[0].UserData as IHistory;
            try
            {
                // The folder itself goes back to the selected version first, then its contents
                // follow using that version's timestamp. An exception part way through leaves the
                // rollbacks already done in place.
                history.Rollback();
                RollbackRecursive(folder, history.Time);
            }
            catch (Exception ex)
            {
                appContext.Messages.Error(Strings.Error_History_CannotRollback, ex);
                return;
            }

            Close();
        }

        /// <summary>
        /// Walks depth first: each child folder is rolled back and descended into before the
        /// current folder's reports are handled.
        /// </summary>
        private void RollbackRecursive(IFolder currentFolder, DateTime time)
        {
            IHistory history;
            foreach (IFolder child in currentFolder.Folders)
            {
                if (child.History.Count > 0)
                {
                    // History is looked up by the target time. When that gives null, the last
                    // entry, at index Count - 1, is used; with 3 entries that is entry 2.
                    history = child.History[time];
                    if (history == null) // Object not present in history
                        history = child.History[child.History.Count - 1];
                    history.Rollback();
                }
                // Recursion runs even when the child folder has no history of its own, so nested
                // items are still reached.
                RollbackRecursive(child, time);
            }

            foreach (IReportBase child in currentFolder.Reports)
            {
                if (child.History.Count > 0)
                {
                    history = child.History[time];
                    if (history == null) // Object not present in history
                        history = child.History[child.History.Count - 1];
                    history.Rollback();
                }
            }
        }

        private void buttonHelp_Click(object sender, EventArgs e)
        {
            appContext.ApplicationHelp.Open(HelpIDs.ObjectHistory);
        }

        private void lvHistory_SelectionChanged(object sender, ListControlEventArgs e)
        {
            ITreeNodeExt node = e.Node as ITreeNodeExt;
            if (node != null)
            {
                // Column 3 is the one headed Comment; its text is copied into the bordered label.
                labelCommentFull.Text = node.GetColumnText(3);
            }
        }

        /// <summary>
        /// Releases the resources used by the form
        /// </summary>
        /// <param name="disposing">true to release managed resources</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ObjectHistoryForm));
            buttonGet = new Button();
            buttonClose = new Button();
            buttonHelp = new Button();
            lvHistory = new ListViewBox();
            ldHistory = new ListDocBox();
            labelHistory = new Label();
            labelCommentFull = new Label();
            buttonGetRecursive = new Button();
            labelCommentCaption = new Label();
            SuspendLayout();
            // buttonGet
            resources.ApplyResources(buttonGet, "buttonGet");
            buttonGet.Name = "buttonGet";
            buttonGet.UseVisualStyleBackColor = true;
            buttonGet.Click += new EventHandler(buttonGet_Click);
            // buttonClose
            resources.ApplyResources(buttonClose, "buttonClose");
            buttonClose.DialogResult = DialogResult.Cancel;
            buttonClose.Name = "buttonClose";
            buttonClose.UseVisualStyleBackColor = true;
            // buttonHelp
            resources.ApplyResources(buttonHelp, "buttonHelp");
            buttonHelp.Name = "buttonHelp";
            buttonHelp.UseVisualStyleBackColor = true;
            buttonHelp.Click += new EventHandler(buttonHelp_Click);
            // lvHistory
            resources.ApplyResources(lvHistory, "lvHistory");
            lvHistory.Caption = false;
            lvHistory.FitLastColumn = true;
            lvHistory.FullRowSelect = true;
            lvHistory.Header = true;
            lvHistory.HelpIcons = false;
            lvHistory.Name = "lvHistory";
            lvHistory.SelectionChanged += new EventHandler<ListControlEventArgs>(lvHistory_SelectionChanged);
            // ldHistory
            ldHistory.DataBufferSize = -1;
            ldHistory.ShowChildrensOfInvisibleNode = false;
            ldHistory.SortingComparer = null;
            // labelHistory
            resources.ApplyResources(labelHistory, "labelHistory");
            labelHistory.Name = "labelHistory";
            // labelCommentFull
            resources.ApplyResources(labelCommentFull, "labelCommentFull");
            labelCommentFull.BorderStyle = BorderStyle.Fixed3D;
            labelCommentFull.Name = "labelCommentFull";
            // buttonGetRecursive
            resources.ApplyResources(buttonGetRecursive, "buttonGetRecursive");
            buttonGetRecursive.Name = "buttonGetRecursive";
            buttonGetRecursive.UseVisualStyleBackColor = true;
            buttonGetRecursive.Click += new EventHandler(buttonGetRecursive_Click);
            // labelCommentCaption
            resources.ApplyResources(labelCommentCaption, "labelCommentCaption");
            labelCommentCaption.Name = "labelCommentCaption";
            // ObjectHistoryForm
            AcceptButton = buttonClose;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = buttonClose;
            Controls.Add(labelCommentCaption);
            Controls.Add(buttonGetRecursive);
            Controls.Add(labelCommentFull);
            Controls.Add(labelHistory);
            Controls.Add(lvHistory);
            Controls.Add(buttonHelp);
            Controls.Add(buttonClose);
            Controls.Add(buttonGet);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "ObjectHistoryForm";
            ShowIcon = false;
            ShowInTaskbar = false;
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
