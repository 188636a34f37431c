/*
 * Provides a dialog that a worker thread drives while a bulk action runs. Each update method goes
 * through OnForm, which uses Invoke when called off the UI thread, so controls are only touched on
 * the UI thread and the worker waits until each update is done. The Abort button sets a flag that
 * the worker reads through Aborted and, if setDocHandler registered a document, also calls that
 * document's AbortPublish. PublishComplete closes the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.GUI.Console.Wizards
{
    /// <summary>
    /// Progress and log of a bulk action that runs on another thread: the calls from that thread
    /// are marshalled here; Abort stops the action (and the handler publishing at the time); the
    /// window closes once the action has finished.
    /// </summary>
    public sealed class frmBulkWizardProgress : Form
    {
        private Label lblMessage;
        private ProgressBar pbProgress;
        private TextBox txtLog;
        private Button cmdAbort;
        /// <summary>
        /// The flag is volatile because the UI thread writes it and the worker thread reads it.
        /// </summary>
        private volatile bool _aborted;
        private ReportDeskBaseDocument _doc;

        public frmBulkWizardProgress(string message)
        {
            ClientSize = new Size(420, 240);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            lblMessage = new Label();
            lblMessage.Text = message;
            lblMessage.SetBounds(10, 10, 400, 20);
            pbProgress = new ProgressBar();
            pbProgress.SetBounds(10, 34, 400, 20);
            txtLog = new TextBox();
            txtLog.Name = "txtLog";
            txtLog.Multiline = true;
            txtLog.ReadOnly = true;
            txtLog.ScrollBars = ScrollBars.Vertical;
            txtLog.SetBounds(10, 60, 400, 140);
            cmdAbort = new Button();
            cmdAbort.Name = "cmdAbort";
            cmdAbort.Text = "Abort";
            cmdAbort.SetBounds(335, 208, 75, 23);
            cmdAbort.Click += delegate
            {
                _aborted = true;
                // Before setDocHandler has been called, _doc is null, so the worker learns of the
                // abort only through the flag.
                if (_doc != null)
                    _doc.AbortPublish();
            };
            Controls.AddRange(new Control[] { lblMessage, pbProgress, txtLog, cmdAbort });
        }

        public bool Aborted
        {
            get { return _aborted; }
        }

        private void OnForm(MethodInvoker work)
        {
            // Invoke is synchronous, so a worker thread calling this blocks until the UI thread
            // has run the delegate.
            if (InvokeRequired)
                Invoke(work);
            else
                work();
        }

        public void setDocHandler(ReportDeskBaseDocument doc)
        {
            _doc = doc;
        }

        public void AppendLog(string line)
        {
            OnForm(delegate { txtLog.AppendText(line + Environment.NewLine); });
        }

        public void UpdateCurrentMessage(string message)
        {
            OnForm(delegate { lblMessage.Text = message; });
        }

        public void UpdateProgrss(int percent)
        {
            // The value is clamped to the bar's default 0–100 range, so 130 shows as 100 and -5 as
            // 0.
            OnForm(delegate { pbProgress.Value = Math.Max(0, Math.Min(100, percent)); });
        }

        /// <summary>The action has ended: the window closes.</summary>
        public void PublishComplete()
        {
            OnForm(delegate { Close(); });
        }
    }
}
