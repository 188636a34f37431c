/*
 * Hosts an IEditor control in a dialog, sizes the window to the editor's preferred size, and ties
 * closing to the editor. Leaving by OK, or by the lone Close button, saves; any other exit
 * discards. Callers set Editor after construction and use ShowOkCancelButton to choose between the
 * Close button and the OK/Cancel pair. Help goes to a HelpContext topic or to the editor itself.
 */
using System;
using System.Windows.Forms;

using Torvodex.Common.Controls;
using AlnoLix.ServerAPI;
using Torvodex.Reporting.Common;


namespace Torvodex.onVision.Forms
{
    /// <summary>
    /// Generic form to edit some object
    /// </summary>
    public class EditorForm : Form
    {
        /// <summary>
        /// Initializes EditorForm instance
        /// </summary>
        public EditorForm()
        {
            InitializeComponent();
        }

        private IEditor _editor;
        private IApplicationContext _context;

        private System.ComponentModel.IContainer components;
        private Panel panelEditor;
        private Button buttonOK;
        private Button buttonCancel;
        private Button buttonClose;
        private Button buttonHelp;

        /// <summary>
        /// Initializes EditorForm instance
        /// </summary>
        /// <param name="context">Application context.</param>
        public EditorForm(IApplicationContext context)
        {
            InitializeComponent();
            _context = context;
            // Help is attached only in this constructor; the parameterless one leaves _context
            // unset and adds no handler to buttonHelp.
            this.buttonHelp.Click += delegate { OnHelp(); };
        }

        /// <summary>
        /// Gets or sets object editor
        /// </summary>
        public IEditor Editor
        {
            get { return _editor; }
            set
            {
                // A null value also fails this test, so the editor cannot be cleared through this
                // setter; each accepted value is shown at once by InitializeEditor.
                if (!(value is Control))
                    throw new System.InvalidOperationException("Editor must be a Control.");
                _editor = value;
                InitializeEditor();
            }
        }

        /// <summary>
        /// Gets or sets whether OK and Cancel buttons are shown instead of the Close button
        /// </summary>
        public bool ShowOkCancelButton
        {
            get
            {
                return this.buttonOK.Visible;
            }
            set
            {
                UpdateButtons(!value);
            }
        }

        private void InitializeEditor()
        {
            if (panelEditor.Controls.Count > 0)
            {
                panelEditor.Controls.Clear();
            }
            if (_editor == null)
                return;
            
            SuspendLayout();
            Control ctrl = _editor as Control;
            
            panelEditor.Controls.Add(ctrl);
            ctrl.Dock = DockStyle.Fill;

            // Size.Empty asks for an unconstrained preferred size, and a zero dimension leaves
            // that side of the form alone. The gap between form and control is kept as the space
            // around the editor: a form 400 high, a control 300 high and a preferred 250 give 350.
            System.Drawing.Size sz = ctrl.GetPreferredSize(System.Drawing.Size.Empty);
            if (sz.Height != 0)
                Height = sz.Height + (Height - ctrl.Height);
            if (sz.Width != 0)
                Width = sz.Width + (Width - ctrl.Width);
            // The fitted size also becomes the minimum, and FixedDialog then stops the user from
            // dragging the border.
            MinimumSize = this.Size;

            FormBorderStyle = FormBorderStyle.FixedDialog;

            ResumeLayout(true);
        }

        private void UpdateButtons(bool showCloseButtonOnly)
        {
            buttonOK.Visible = !showCloseButtonOnly;
            buttonCancel.Visible = !showCloseButtonOnly;
            buttonClose.Visible = showCloseButtonOnly;
            if (showCloseButtonOnly)
            {
                AcceptButton = buttonClose;
                CancelButton = buttonClose;
            }
            else
            {
                // Cancel's right edge moves to line up with Close's. If Close ends at 300 and
                // Cancel at 220, OK and Cancel both shift right by 80.
                int delta = buttonClose.Right - buttonCancel.Right;
                buttonOK.Left += delta;
                buttonCancel.Left += delta;
                AcceptButton = buttonOK;
                CancelButton = buttonCancel;
            }
        }

        // Protected virtual members
        protected virtual Torvodex.Reporting.Common.HelpIDs HelpContext 
        {
            get { return Torvodex.Reporting.Common.HelpIDs.None; }
        }
        private void OnHelp()
        {
            // A subclass that overrides HelpContext gets that application help topic; otherwise
            // the editor handles help itself.
            if (HelpContext != Torvodex.Reporting.Common.HelpIDs.None)
                _context.ApplicationHelp.Open(HelpContext);
            else
                _editor.OnHelp();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);

            // In Close-only mode, or with OK, the form commits through Save(false), and any result
            // other than OK keeps it open. Other closes, such as Cancel, call Discard.
            if (!(this.ShowOkCancelButton) ||
                (this.DialogResult == DialogResult.OK))
            {
                if (_editor.Save(false) != EditorResult.OK)
                    e.Cancel = true;
            }
            else
            {
                _editor.Discard();
            }
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditorForm));
            panelEditor = new Panel();
            buttonOK = new Button();
            buttonCancel = new Button();
            buttonClose = new Button();
            buttonHelp = new Button();
            SuspendLayout();
            // panelEditor
            resources.ApplyResources(panelEditor, "panelEditor");
            panelEditor.Name = "panelEditor";
            // buttonOK
            resources.ApplyResources(buttonOK, "buttonOK");
            buttonOK.DialogResult = DialogResult.OK;
            buttonOK.Name = "buttonOK";
            buttonOK.UseVisualStyleBackColor = true;
            // buttonCancel
            resources.ApplyResources(buttonCancel, "buttonCancel");
            buttonCancel.DialogResult = DialogResult.Cancel;
            buttonCancel.Name = "buttonCancel";
            buttonCancel.UseVisualStyleBackColor = true;
            // buttonClose
            resources.ApplyResources(buttonClose, "buttonClose");
            buttonClose.DialogResult = DialogResult.OK;
            buttonClose.Name = "buttonClose";
            buttonClose.UseVisualStyleBackColor = true;
            // buttonHelp
            resources.ApplyResources(buttonHelp, "buttonHelp");
            buttonHelp.Name = "buttonHelp";
            buttonHelp.UseVisualStyleBackColor = true;
            // EditorForm
            AcceptButton = buttonClose;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = buttonClose;
            Controls.Add(buttonHelp);
            Controls.Add(buttonClose);
            Controls.Add(buttonCancel);
            Controls.Add(buttonOK);
            Controls.Add(panelEditor);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "EditorForm";
            ShowIcon = false;
            ShowInTaskbar = false;
            ResumeLayout(false);
        }
    }
}
