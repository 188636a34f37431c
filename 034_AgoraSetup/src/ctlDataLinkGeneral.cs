/*
 * A docked panel for editing the data-link source folder and the force-update flag through a
 * DataLink. On Load it shows the saved values. Each later change saves both values again through
 * DataLinkUpdateSettingsSet and shows any error in a message box. A change can come from leaving
 * the box, from a text change made while the box is unfocused, or from the checkbox.
 */
using System;
using System.Windows.Forms;

namespace Agora.Setup
{
    public partial class ctlDataLinkGeneral : UserControl
    {
        DataLink oDataLink;
        private bool IsRunningWithMONO;

        public ctlDataLinkGeneral(DataLink dataLink, bool IsRunningWithMONO)
        {
            InitializeComponent();
            // Load and Leave are attached here; TextChanged and CheckedChanged are attached in
            // InitializeComponent.
            this.Load += new System.EventHandler(frmDataLinkGeneral_Load);
            this.Dock = DockStyle.Fill;
            cbDataLinkLocation.Leave += new System.EventHandler(cbDataLinkLocation_Leave);
            oDataLink = dataLink;
            this.IsRunningWithMONO = IsRunningWithMONO;
        }

        protected override void Dispose(bool disposing)
        {

            if (disposing)
            {
                // A new delegate with the same target and method is equal to the attached one, so
                // this removes the Load handler.
                this.Load -= new System.EventHandler(frmDataLinkGeneral_Load);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Setting Text while the box is unfocused fires TextChanged, which saves at once with the
        /// checkbox still unchecked. If the stored flag is true, setting Checked then saves again
        /// with true.
        /// </summary>
        private void frmDataLinkGeneral_Load(object sender, EventArgs e)
        {
            string SourceLocation = "";
            bool ForceUpdate = false;
            oDataLink.DataLinkUpdateSettingsGet(ref SourceLocation, ref ForceUpdate);
            cbDataLinkLocation.Text = SourceLocation;
            chkForceUpdate.Checked = ForceUpdate;
        }

        /// <summary>
        /// Dialog exceptions are ignored. A chosen path is saved through TextChanged because the
        /// box is not focused.
        /// </summary>
        private void btDataLinkLocation_Click(object sender, EventArgs e)
        {
            try
            {
                if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                {
                    cbDataLinkLocation.Text = folderBrowserDialog1.SelectedPath;
                }
            }
            catch (Exception)
            {
            }
        }

        private void cbDataLinkLocation_TextChanged(object sender, EventArgs e)
        {
            // Text typed into the box is saved when the box loses focus, not on each keystroke.
            if (cbDataLinkLocation.Focused)
                return;
            // This runs for programmatic changes such as Load or a path chosen in the folder
            // browser.
            string err = "";
            oDataLink.DataLinkUpdateSettingsSet(cbDataLinkLocation.Text.Trim(), chkForceUpdate.Checked, ref err);
            if (err != "")
                MessageBox.Show(err, "Setup");
        }

        /// <summary>
        /// Typed text is saved here; a blank or missing folder shows "Invalid Folder".
        /// </summary>
        private void cbDataLinkLocation_Leave(object sender, EventArgs e)
        {
            string err = "";
            oDataLink.DataLinkUpdateSettingsSet(cbDataLinkLocation.Text.Trim(), chkForceUpdate.Checked, ref err);
            if (err != "")
                MessageBox.Show(err, "Setup");
        }

        /// <summary>
        /// The current box text is saved with the flag, so an invalid folder also blocks saving the
        /// flag and shows the error.
        /// </summary>
        private void chkForceUpdate_CheckedChanged(object sender, EventArgs e)
        {
            string err = "";
            oDataLink.DataLinkUpdateSettingsSet(cbDataLinkLocation.Text.Trim(), chkForceUpdate.Checked, ref err);
            if (err != "")
                MessageBox.Show(err, "Setup");
        }
       
    }
}
