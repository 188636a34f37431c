/*
 * Small dialogs and windows of the console: a progress message for work on another thread, a
 * folder picker for importing, a list of launched files, a node's property sheet and the single
 * alert task window. The launched-file and alert windows follow events that may be raised off the
 * UI thread. They rebuild their lists in full on each change and hide instead of closing when the
 * user closes them, so one instance stays in use.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.GUI.Console.Launch;

namespace Agora.ReportDesk.GUI.Console.Forms
{
    /// <summary>
    /// A message with a marquee bar, shown while a command works on another thread; Cancel closes it.
    /// </summary>
    public sealed class frmProgress : Form
    {
        public frmProgress(string title, string message)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            // With no control box the user cannot close it; only Cancel does.
            ControlBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(320, 70);
            Label label = new Label();
            label.Text = message;
            label.SetBounds(10, 10, 300, 20);
            ProgressBar bar = new ProgressBar();
            bar.Style = ProgressBarStyle.Marquee;
            bar.SetBounds(10, 38, 300, 20);
            Controls.AddRange(new Control[] { label, bar });
        }

        public void Cancel()
        {
            // Closing then disposing means this instance cannot be shown again; the next operation
            // needs a new one.
            Close();
            Dispose();
        }
    }

    /// <summary>
    /// Picks a folder on disk to import: its files, and whether a Report Desk folder is made for it.
    /// </summary>
    public sealed class frmImportFolder : Form
    {
        private TextBox txtFolder;
        private CheckBox chkCreateFolder;

        public frmImportFolder(ReportDeskConsole console)
        {
            Text = ReportDeskCommon.ReportDeskTitle + " - " + console.oAgora.Culture.TransMes("@FOLDER");
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 100);
            txtFolder = new TextBox();
            txtFolder.Name = "txtFolder";
            txtFolder.SetBounds(10, 10, 320, 20);
            Button cmdBrowse = new Button();
            cmdBrowse.Text = "...";
            cmdBrowse.SetBounds(340, 8, 70, 23);
            // The chosen folder replaces whatever was typed; a cancelled browse leaves the text as
            // it was.
            cmdBrowse.Click += delegate
            {
                using (FolderBrowserDialog dialog = new FolderBrowserDialog())
                {
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                        txtFolder.Text = dialog.SelectedPath;
                }
            };
            chkCreateFolder = new CheckBox();
            chkCreateFolder.Name = "chkCreateFolder";
            chkCreateFolder.Text = console.oAgora.Culture.TransMes("@FOLDER");
            chkCreateFolder.Checked = true;
            chkCreateFolder.SetBounds(10, 40, 320, 20);
            Button cmdOK = new Button();
            cmdOK.Name = "cmdOK";
            cmdOK.Text = console.oAgora.Culture.TransMes("@OK&");
            cmdOK.SetBounds(254, 68, 75, 23);
            // OK has no DialogResult of its own. It closes the dialog only once the typed path
            // names an existing folder; otherwise it shows an error and leaves the dialog open.
            cmdOK.Click += delegate
            {
                if (!Directory.Exists(txtFolder.Text))
                {
                    MessageBox.Show(this, console.oAgora.Culture.TransMes("@INVALID_SELECT"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                DialogResult = DialogResult.OK;
            };
            Button cmdCancel = new Button();
            cmdCancel.Text = console.oAgora.Culture.TransMes("@CANCEL&");
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.SetBounds(335, 68, 75, 23);
            Controls.AddRange(new Control[] { txtFolder, cmdBrowse, chkCreateFolder, cmdOK, cmdCancel });
            CancelButton = cmdCancel;
        }

        public bool CreateNewFolder
        {
            get { return chkCreateFolder.Checked; }
        }

        /// <summary>The folder's path, ending with a separator so that its own name is the last but one part.</summary>
        public string FolderName
        {
            // Trailing separators are trimmed before one is appended, so C:\Data\Q1 and
            // C:\Data\Q1\\ both give C:\Data\Q1\.
            get { return txtFolder.Text.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar; }
        }

        public string[] SelectedFiles
        {
            // Only the folder's top-level files, read from disk each time the property is used.
            get { return Directory.GetFiles(txtFolder.Text); }
        }
    }

    /// <summary>The files launched from the Report Desk that are still open.</summary>
    public sealed class ReportDeskLaunchedFileViewer : Form
    {
        private ReportDeskConsole _console;
        private ListView lvFiles;

        public ReportDeskLaunchedFileViewer(ReportDeskConsole console)
        {
            _console = console;
            // The ampersand that marks a menu accelerator is removed from the translated text.
            Text = ReportDeskCommon.ReportDeskTitle + " - " + console.oAgora.Culture.TransMes("@RUNNING_PROC &R").Replace("&", "");
            ClientSize = new Size(460, 240);
            lvFiles = new ListView();
            lvFiles.Name = "lvFiles";
            lvFiles.View = View.Details;
            lvFiles.Dock = DockStyle.Fill;
            lvFiles.Columns.Add(console.oAgora.Culture.TransMes("@TITLE"), 300);
            lvFiles.Columns.Add("", 140);
            Controls.Add(lvFiles);
            // The manager's updates drive the list for as long as the window lives.
            console.LaunchManager.ManagerUpdated += Updated;
            FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                // A close by the user is cancelled and the window only hidden, so it can be shown
                // again; closes for other reasons go ahead.
                e.Cancel = e.CloseReason == CloseReason.UserClosing;
                Hide();
            };
            EnsureUpToDate();
        }

        private void Updated()
        {
            // Updates can arrive on another thread, so the rebuild is posted to the window's own
            // thread.
            if (InvokeRequired)
                BeginInvoke(new MethodInvoker(EnsureUpToDate));
            else
                EnsureUpToDate();
        }

        public void EnsureUpToDate()
        {
            // The list is rebuilt from the manager's current files, each marked when its file has
            // been modified.
            lvFiles.Items.Clear();
            for (int i = 0; i < _console.LaunchManager.Count; i++)
            {
                ReportDeskLaunchedFile file = _console.LaunchManager[i];
                ListViewItem item = lvFiles.Items.Add(file.Title);
                item.SubItems.Add(file.Modified ? _console.oAgora.Culture.TransMes("@MODIFIED") : "");
            }
        }
    }

    /// <summary>The stored details and attributes of a node.</summary>
    public sealed class NodeProperties : Form
    {
        public NodeProperties(ReportDeskNode node, ReportDeskUser user, string title, string path, Icon icon, Agora.Gateway.csCulture culture)
        {
            Text = title + " - " + culture.TransMes("@PROPERTIES&").Replace("&", "");
            // Without an icon the form keeps its default one.
            if (icon != null)
                Icon = icon;
            ClientSize = new Size(420, 300);
            ListView lv = new ListView();
            lv.Name = "lvProperties";
            lv.View = View.Details;
            lv.Dock = DockStyle.Fill;
            lv.Columns.Add("", 140);
            lv.Columns.Add("", 260);
            Add(lv, culture.TransMes("@TITLE"), node.Title);
            Add(lv, "Path", path);
            Add(lv, "ID", node.NodeID.ToString());
            Add(lv, "Code", node.Code);
            Add(lv, "Comments", node.Comments);
            // Every stored attribute of the node follows the fixed rows as a code and value pair.
            foreach (ReportDeskAttribute attribute in ReportDeskData.GetAttributes(node, user))
                Add(lv, attribute.Code, Convert.ToString(attribute.Value));
            Controls.Add(lv);
        }

        private static void Add(ListView lv, string name, string value)
        {
            lv.Items.Add(name).SubItems.Add(value);
        }
    }

    /// <summary>The alert tasks the alert manager holds for this user, to run or remove.</summary>
    public sealed class frmAlertMaintenance : Form
    {
        /// <summary>
        /// Created with the type, so every caller shares one window and its single event
        /// subscription.
        /// </summary>
        public static readonly frmAlertMaintenance Instance = new frmAlertMaintenance();

        private ListView lvTasks;

        private frmAlertMaintenance()
        {
            Text = ReportDeskCommon.ReportDeskTitle + " - Alert";
            ClientSize = new Size(420, 260);
            lvTasks = new ListView();
            lvTasks.Name = "lvTasks";
            lvTasks.View = View.Details;
            lvTasks.Dock = DockStyle.Fill;
            lvTasks.Columns.Add("Task", 400);
            Controls.Add(lvTasks);
            FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                // As in the launched-file viewer, a close by the user only hides the window.
                e.Cancel = e.CloseReason == CloseReason.UserClosing;
                Hide();
            };
            Alert.AlertTaskManager.Instance.AlertTaskEventListUpdated += delegate
            {
                // Events that arrive before the window has a handle are ignored, since BeginInvoke
                // needs one; Display reads the full list when the window is shown.
                if (IsHandleCreated)
                    BeginInvoke(new MethodInvoker(Display));
            };
        }

        /// <summary>Lists the tasks the console follows and brings the window up.</summary>
        public void Display()
        {
            // The list is emptied and refilled from the manager every time, then the window is
            // shown and raised.
            lvTasks.Items.Clear();
            for (int i = 0; i < Alert.AlertTaskManager.Instance.Count; i++)
            {
                Alert.AlertTaskEvent e = Alert.AlertTaskManager.Instance[i];
                // A task described as Daily figures with status Running shows as "Daily figures
                // (Running)".
                lvTasks.Items.Add(e.Description + " (" + e.Status + ")");
            }
            Show();
            BringToFront();
        }
    }
}
