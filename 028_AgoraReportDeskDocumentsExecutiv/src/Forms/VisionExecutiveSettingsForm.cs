/*
 * Builds a scrollable settings panel for a ReportDeskExecutiveDocument that the host pulls out
 * with getSettingsPanel. It holds three checkboxes plus a preview page row and column group that
 * starts hidden. loadStoredSettingsIntoControls copies the document's Settings into the controls,
 * and applySettingsChanges writes them back. Each checkbox change calls
 * fireExecutiveSettingsChanged on the same document, and a Ctrl+Alt right-click on the panel shows
 * or hides the preview page group.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Agora.Common.Alert;
using Agora.Athena;
using Agora.Engine;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;


namespace Agora.ReportDesk.Documents.Executive.Forms
{
	/// <summary>
	/// Form used as a Settings Panel within the ReportDesk IDE.
	/// </summary>
	public class VisionExecutiveSettingsForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel panel1;
		private System.ComponentModel.Container components;
        private CheckBox chkShowFooters;
        private CheckBox chkShowHeaders;
        private CheckBox chkAllowImages;
        private Label label1;
        private Label label2;
        private GroupBox gbPreviewPage;
        private TextBox txtPageRow;
        private TextBox txtPageColumn;
        /// <summary>
        /// Document whose Settings are read and written and whose change notification is fired; set
        /// once by the constructor and cleared on Dispose.
        /// </summary>
        private ReportDeskExecutiveDocument _execDoc;

        /// <summary>
        /// Standard Constructor
        /// </summary>
        /// <param name="execDoc"></param>
		public VisionExecutiveSettingsForm( ReportDeskExecutiveDocument execDoc)
		{
			// Must run before the MouseDown hookup below, because panel1 is created inside
			// InitializeComponent and is null until then.
			InitializeComponent();

            // ReportDeskExecutiveDocument reference
            _execDoc = execDoc;	
            
            // attach Mouse Handler to switch extra settings on/off => Preview Page Settings
            this.panel1.MouseDown += new MouseEventHandler(panel1_MouseDown);
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
        protected override void Dispose(bool disposing)
		{
			if( disposing )
			{
                // detach Event Handler
                this.panel1.MouseDown -= new MouseEventHandler(panel1_MouseDown);

                // Once this is null, loadStoredSettingsIntoControls returns at once instead of
                // touching the document.
                _execDoc = null;
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.panel1 = new System.Windows.Forms.Panel();
            this.gbPreviewPage = new System.Windows.Forms.GroupBox();
            this.txtPageColumn = new System.Windows.Forms.TextBox();
            this.txtPageRow = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.chkAllowImages = new System.Windows.Forms.CheckBox();
            this.chkShowFooters = new System.Windows.Forms.CheckBox();
            this.chkShowHeaders = new System.Windows.Forms.CheckBox();
            this.panel1.SuspendLayout();
            this.gbPreviewPage.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles) ((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.AutoScroll = true;
            this.panel1.AutoScrollMinSize = new System.Drawing.Size(216, 176);
            this.panel1.Controls.Add(this.gbPreviewPage);
            this.panel1.Controls.Add(this.chkAllowImages);
            this.panel1.Controls.Add(this.chkShowFooters);
            this.panel1.Controls.Add(this.chkShowHeaders);
            this.panel1.Location = new System.Drawing.Point(8, 8);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(360, 246);
            this.panel1.TabIndex = 0;
            // 
            // gbPreviewPage
            // 
            this.gbPreviewPage.Controls.Add(this.txtPageColumn);
            this.gbPreviewPage.Controls.Add(this.txtPageRow);
            this.gbPreviewPage.Controls.Add(this.label2);
            this.gbPreviewPage.Controls.Add(this.label1);
            this.gbPreviewPage.Location = new System.Drawing.Point(4, 85);
            this.gbPreviewPage.Name = "gbPreviewPage";
            this.gbPreviewPage.Size = new System.Drawing.Size(160, 72);
            this.gbPreviewPage.TabIndex = 5;
            this.gbPreviewPage.TabStop = false;
            this.gbPreviewPage.Tag = "@PREVIEW";
            this.gbPreviewPage.Text = "Preview Page";
            this.gbPreviewPage.Visible = false;
            // 
            // txtPageColumn
            // 
            this.txtPageColumn.Location = new System.Drawing.Point(91, 41);
            this.txtPageColumn.Name = "txtPageColumn";
            this.txtPageColumn.Size = new System.Drawing.Size(60, 20);
            this.txtPageColumn.TabIndex = 1;
            this.txtPageColumn.Text = "0";
            // 
            // txtPageRow
            // 
            this.txtPageRow.Location = new System.Drawing.Point(11, 40);
            this.txtPageRow.Name = "txtPageRow";
            this.txtPageRow.Size = new System.Drawing.Size(61, 20);
            this.txtPageRow.TabIndex = 0;
            this.txtPageRow.Text = "0";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(88, 16);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(64, 16);
            this.label2.TabIndex = 10;
            this.label2.Tag = "@COLUMN";
            this.label2.Text = "Column";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(64, 16);
            this.label1.TabIndex = 9;
            this.label1.Tag = "@ROW";
            this.label1.Text = "Row";
            // 
            // chkAllowImages
            // 
            this.chkAllowImages.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkAllowImages.Location = new System.Drawing.Point(12, 59);
            this.chkAllowImages.Name = "chkAllowImages";
            this.chkAllowImages.Size = new System.Drawing.Size(344, 16);
            this.chkAllowImages.TabIndex = 4;
            this.chkAllowImages.Tag = "@IMAGES_ALLOW";
            this.chkAllowImages.Text = "Allow Images";
            this.chkAllowImages.CheckedChanged += new System.EventHandler(this.chkAllowImages_CheckedChanged);
            // 
            // chkShowFooters
            // 
            this.chkShowFooters.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkShowFooters.Location = new System.Drawing.Point(12, 37);
            this.chkShowFooters.Name = "chkShowFooters";
            this.chkShowFooters.Size = new System.Drawing.Size(344, 16);
            this.chkShowFooters.TabIndex = 3;
            this.chkShowFooters.Tag = "@FOOTERS_SHOW";
            this.chkShowFooters.Text = "Show Footers";
            this.chkShowFooters.CheckedChanged += new System.EventHandler(this.chkShowFooters_CheckedChanged);
            // 
            // chkShowHeaders
            // 
            this.chkShowHeaders.Anchor = ((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkShowHeaders.Location = new System.Drawing.Point(12, 13);
            this.chkShowHeaders.Name = "chkShowHeaders";
            this.chkShowHeaders.Size = new System.Drawing.Size(344, 16);
            this.chkShowHeaders.TabIndex = 2;
            this.chkShowHeaders.Tag = "@HEADERS_SHOW";
            this.chkShowHeaders.Text = "Show Headers";
            this.chkShowHeaders.CheckedChanged += new System.EventHandler(this.chkShowHeaders_CheckedChanged);
            // 
            // VisionExecutiveSettingsForm
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(376, 262);
            this.Controls.Add(this.panel1);
            this.Name = "VisionExecutiveSettingsForm";
            this.Text = "VisionExecutiveSettings";
            this.panel1.ResumeLayout(false);
            this.gbPreviewPage.ResumeLayout(false);
            this.gbPreviewPage.PerformLayout();
            this.ResumeLayout(false);
        }
		#endregion

        // ===========================================================================
        //                             IMPLEMENTATION
        // ===========================================================================
        #region IMPLEMENTATION
        public Panel getSettingsPanel()
        {
            // Returns the same panel instance on every call; all settings controls are children of
            // it, so hosting the panel alone shows the whole settings UI.
            return panel1;
        }

        public void loadStoredSettingsIntoControls()
        {
            // No document means nothing to load; the controls keep their current values, for
            // example "0" in both page boxes.
            if (_execDoc == null)
                return;

            try
            {
                // Setting Checked to a different value raises CheckedChanged, so loading can call
                // fireExecutiveSettingsChanged once per checkbox whose state flips.
                chkShowFooters.Checked = _execDoc.Settings.ShowFooters;
                chkShowHeaders.Checked = _execDoc.Settings.ShowHeaders;
                chkAllowImages.Checked = _execDoc.Settings.AllowImages;
                // Concatenating with an empty string turns the integer into text, for example
                // column 3 becomes "3".
                txtPageColumn.Text = "" + _execDoc.Settings.PreviewPageColumn;
                txtPageRow.Text = "" + _execDoc.Settings.PreviewPageRow;
            }
            catch (System.Exception e)
            {
                // Any failure while reading Settings is reported in a message box, and controls
                // assigned before the failure keep their new values.
                MessageBox.Show(e.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public void applySettingsChanges()
        {
            // Writes control state into the document in order: the three flags first, then the two
            // parsed page numbers.
            _execDoc.Settings.ShowFooters = chkShowFooters.Checked;
            _execDoc.Settings.ShowHeaders = chkShowHeaders.Checked;
            _execDoc.Settings.AllowImages = chkAllowImages.Checked;
            // int.Parse throws for text that is not a whole number, such as "" or "abc", and
            // nothing here catches it, so the exception reaches the caller. By then the three
            // flags have already been written.
            _execDoc.Settings.PreviewPageRow = int.Parse(txtPageRow.Text);
            _execDoc.Settings.PreviewPageColumn = int.Parse(txtPageColumn.Text);
        }

        public void checkSettingsForApplying()
        {
        }
        #endregion
        // ===========================================================================
        //                              END IMPLEMENTATION
        // ===========================================================================

        #region GUI EVENTS AND METHODS

        /// <summary>
        /// Executes the logic for the "Show Headers" change.
        /// </summary>
        /// <param name="sender">Reference to the calling object.</param>
        /// <param name="e">Event Arguments.</param>
        private void chkShowHeaders_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Only signals a change; the new checkbox state reaches Settings only when
                // applySettingsChanges runs.
                _execDoc.fireExecutiveSettingsChanged();
            }
            catch (System.Exception E)
            {
                MessageBox.Show(E.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Executes the logic for the "Show Footers" change.
        /// </summary>
        /// <param name="sender">Reference to the calling object.</param>
        /// <param name="e">Event Arguments.</param>
        private void chkShowFooters_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                _execDoc.fireExecutiveSettingsChanged();
            }
            catch (System.Exception E)
            {
                MessageBox.Show(E.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void chkAllowImages_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Same notification as the header and footer boxes, with failures shown in a
                // message box instead of escaping the event.
                _execDoc.fireExecutiveSettingsChanged();
            }
            catch (System.Exception E)
            {
                MessageBox.Show(E.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Executes the logic for the "Preview Page Row" change.
        /// </summary>
        /// <param name="sender">Reference to the calling object.</param>
        /// <param name="e">Event Arguments.</param>
        private void txtPageRow_TextChanged(object sender, System.EventArgs e)
        {
            try
            {
                _execDoc.fireExecutiveSettingsChanged();
            }
            catch (System.Exception E)
            {
                MessageBox.Show(E.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Executes the logic for the "Preview Page Column" change.
        /// </summary>
        /// <param name="sender">Reference to the calling object.</param>
        /// <param name="e">Event Arguments.</param>
        private void txtPageColumn_TextChanged(object sender, System.EventArgs e)
        {
            try
            {
                _execDoc.fireExecutiveSettingsChanged();
            }
            catch (System.Exception E)
            {
                MessageBox.Show(E.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Executes the logic for the mouse down on the GUI.
        /// </summary>
        /// <param name="sender">Reference to the calling object.</param>
        /// <param name="e">Event Arguments.</param>
        private void panel1_MouseDown(object sender, MouseEventArgs e)
        {
            // Exceptions from the modifier check are shown in a message box rather than raised out
            // of the mouse event.
            try
            {
                // right mouse button with Ctrl+Alt keys down
                if (e.Button == MouseButtons.Right 
                    && ReportDeskCommon.IsModifierDown("Control")
                    && ReportDeskCommon.IsModifierDown("Alt"))
                {
                    // The group starts with Visible false, so the first right-click with Ctrl and
                    // Alt held shows it and the next one hides it again.
                    gbPreviewPage.Visible = !gbPreviewPage.Visible;
                }
            }
            catch (System.Exception E)
            {
                MessageBox.Show(E.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }                
        }
        #endregion
    }
}
