/*
 * Settings form whose controls are built in code on one panel, which getSettingsPanel hands out so
 * the panel can be hosted elsewhere. Every checkbox or text change goes through Changed to the
 * SettingChanged event. The property setters raise _loading around their assignment, so loading
 * values from code raises no event and only user edits do.
 */
using System;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
    /// <summary>
    /// The BIRT handler's settings panel: static publishing on or off, live previews, and the
    /// folder of the BIRT runtime engine. Every change raises SettingChanged.
    /// </summary>
    public class frmSettings : Form
    {
        private Panel pnlSettings;
        private CheckBox chkEnableStatic;
        private CheckBox chkPreviewLive;
        private TextBox txtRuntimeEngine;
        /// <summary>
        /// True only while a property setter is assigning a control value, which makes Changed
        /// ignore the resulting change event.
        /// </summary>
        private bool _loading;

        public event EventHandler SettingChanged;

        public frmSettings()
        {
            pnlSettings = new Panel();
            pnlSettings.Dock = DockStyle.Fill;
            chkEnableStatic = new CheckBox();
            chkEnableStatic.Text = "Enable static publishing";
            chkEnableStatic.SetBounds(10, 10, 300, 20);
            chkPreviewLive = new CheckBox();
            chkPreviewLive.Text = "Preview live reports";
            chkPreviewLive.SetBounds(10, 35, 300, 20);
            Label lblEngine = new Label();
            lblEngine.Text = "Runtime engine folder";
            lblEngine.SetBounds(10, 63, 130, 20);
            txtRuntimeEngine = new TextBox();
            txtRuntimeEngine.SetBounds(145, 60, 300, 20);
            pnlSettings.Controls.AddRange(new Control[] { chkEnableStatic, chkPreviewLive, lblEngine, txtRuntimeEngine });
            Controls.Add(pnlSettings);

            chkEnableStatic.CheckedChanged += Changed;
            chkPreviewLive.CheckedChanged += Changed;
            txtRuntimeEngine.TextChanged += Changed;
        }

        private void Changed(object sender, EventArgs e)
        {
            // The event fires only when it has subscribers and the change did not come from a
            // property setter.
            if (!_loading && SettingChanged != null)
                SettingChanged(this, e);
        }

        public Panel getSettingsPanel()
        {
            return pnlSettings;
        }

        public bool BIRTSettingEnableStatic
        {
            get { return chkEnableStatic.Checked; }
            // Assigning the value a checkbox already has raises no CheckedChanged event.
            set { _loading = true; chkEnableStatic.Checked = value; _loading = false; }
        }

        public bool BIRTSettingPreviewLive
        {
            get { return chkPreviewLive.Checked; }
            set { _loading = true; chkPreviewLive.Checked = value; _loading = false; }
        }

        public string BIRTSettingRuntimeEngine
        {
            get { return txtRuntimeEngine.Text; }
            set { _loading = true; txtRuntimeEngine.Text = value; _loading = false; }
        }
    }
}
