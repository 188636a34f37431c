/*
 * Shows a WinForms settings panel that a host reaches through ReportDeskServerConfigHandler: the
 * host takes ServerConfigPanel to display and reads ServerConfigSave to get the chosen values as
 * XML. The checkbox handlers cascade enabled state, with serialization gating compression and disk
 * persistence, and disk persistence gating the working-folder controls. The Test button calls the
 * service at the typed URL and reports the result in a message box.
 */
using System;
using System.Text;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using System.Xml;
using System.IO;

namespace Agora.ReportDesk.Documents.Athena.ServerConfig
{
    public partial class frmServerConfig : Form, ReportDeskServerConfigHandler
    {
        #region "Constructor and Default"

        public frmServerConfig()
        {
            InitializeComponent();

            // The designer leaves this box unchecked, so setting it here raises
            // chkAllowSerialize_CheckedChanged, which enables the compression and disk checkboxes;
            // without it they keep their designer-disabled state.
            this.chkAllowSerialize.Checked = true;
        }

        #endregion
 
        public bool ServerConfigEnabled
        {
            get { return (true); }
        }

        public System.Drawing.Icon ServerConfigIcon
        {
            get { throw new Exception("The method or operation is not implemented."); }
        }

        public string ServerConfigTreeTitle
        {
            get { return ("Web Reporting Options"); }
        }

        public string ServerConfigInternalCode
        {
            get { return ("Athena"); }
        }

        public Panel ServerConfigPanel
        {
            // Returns the live designer panel, so ServerConfigSave reads whatever the user set in
            // it.
            get { return (this.panel1); }
        }

        public string ServerConfigSave
        {
            get 
            {
                // Elements are written as siblings with no enclosing root and no XML declaration,
                // so the result is a fragment such as
                // <SQSConnectionString>…</SQSConnectionString><SQSConnectionPoolSize>10</SQSConnectionPoolSize>…
                StringBuilder sb = new StringBuilder();
                StringWriter sww = new StringWriter(sb);
                XmlTextWriter w = new XmlTextWriter(sww);

                w.WriteStartElement("SQSConnectionString");
                w.WriteString(txtEIFURL.Text);
                w.WriteFullEndElement();

                w.WriteStartElement("SQSConnectionPoolSize");
                w.WriteString("" + (int)this.udConnectionPoolSize.Value);
                w.WriteFullEndElement();

                w.WriteStartElement("SQSConnectionTimeout");
                // The cast binds before the multiply, turning the minutes shown in the UI into
                // seconds: the default 50000 becomes 3000000, and the 10000000 maximum gives
                // 600000000, which still fits in an int.
                w.WriteString("" + (int)this.udConnectionTimeout.Value * 60);
                w.WriteFullEndElement();


                w.WriteStartElement("ManagerAllowCompression");
                w.WriteString(this.chkAllowCompression.Checked ? "True" : "False");
                w.WriteFullEndElement();

                w.WriteStartElement("ManagerAllowSerialize");
                w.WriteString(this.chkAllowSerialize.Checked ? "True" : "False");
                w.WriteFullEndElement();

                w.WriteStartElement("ManagerIterationsUntilSerialize");
                w.WriteString("" + (int)this.udIterationsSerialize.Value);
                w.WriteFullEndElement();
                
                w.WriteStartElement("ManagerIterationsUntilCompress");
                w.WriteString("" + (int)this.udIterationsCompression.Value);
                w.WriteFullEndElement();

                w.WriteStartElement("ManagerIterationsUntilToDisk");
                w.WriteString("" + (int)this.udIterationsDisk.Value);
                w.WriteFullEndElement();

 
                w.WriteStartElement("ManagerIdleTime");
                w.WriteString("" + (int)this.udIdleTime.Value);
                w.WriteFullEndElement();

                w.WriteStartElement("ManagerWorkingDirectory");
                // Checked is read even while the checkbox is disabled because serialization is
                // off, so a previously chosen folder is still written in that state; when
                // unchecked, an empty element is written.
                w.WriteString(this.chkAllowDisk.Checked ? this.txtWorkingFolder.Text : "");
                w.WriteFullEndElement();

                // Close flushes the writer into sb, so the string must be read after this call.
                w.Close();

                return (sb.ToString());
            }
        }
        public void ServerConfigLoad(string xmlBuffer)
        {
        }

        public bool ServerConfigEdittingServer
        {
            set {}
        }

        public bool ServerConfigEdittingToken
        {
            set {}
        }

        #region "GUI Events"

        private void chkAllowDisk_CheckedChanged(object sender, EventArgs e)
        {
            // Both Enabled and Checked are tested so that when serialization disables this
            // checkbox, its dependents are disabled too even though it stays checked.
            this.lblDisk.Enabled = this.chkAllowDisk.Enabled && this.chkAllowDisk.Checked;
            this.udIterationsDisk.Enabled = this.lblDisk.Enabled;
            this.gbWorkingFolder.Enabled = this.lblDisk.Enabled;
            this.txtWorkingFolder.Enabled = this.lblDisk.Enabled;
            this.cmdAssistWorkingFolder.Enabled = this.lblDisk.Enabled;
        }

        private void chkAllowCompression_CheckedChanged(object sender, EventArgs e)
        {
            this.lblCompression.Enabled = this.chkAllowCompression.Enabled && this.chkAllowCompression.Checked;
            this.udIterationsCompression.Enabled = this.lblCompression.Enabled;
        }

        private void chkAllowSerialize_CheckedChanged(object sender, EventArgs e)
        {
            // Changing a checkbox's Enabled does not raise CheckedChanged, so the child handlers
            // are called directly below; their sender and e arguments are unused, which makes
            // passing null harmless.
            this.lblSerialize.Enabled = this.chkAllowSerialize.Checked;
            this.udIterationsSerialize.Enabled = this.lblSerialize.Enabled;
            this.chkAllowDisk.Enabled = this.lblSerialize.Enabled;
            this.chkAllowDisk_CheckedChanged(null,null);
            this.chkAllowCompression.Enabled = this.lblSerialize.Enabled;
            this.chkAllowCompression_CheckedChanged(null,null);
        }


        private void cmdAssistWorkingFolder_Click(object sender, EventArgs e)
        {
            // Cancel leaves the current folder text untouched; any other result copies the
            // selected path.
            if (this.folderBrowserDialog1.ShowDialog(this) == DialogResult.Cancel)
                return;

            this.txtWorkingFolder.Text = this.folderBrowserDialog1.SelectedPath;
        }


        private void cmdTest_Click(object sender, EventArgs e)
        {
            try
            {
                // The proxy's Url is set before the call so the typed address is probed;
                // HelloWorld serves only as a round trip, and any exception, including a malformed
                // URL, is shown as an error message.
                Agora.ReportDesk.Documents.Athena.EIFServices.Alrivik EIFService = new Agora.ReportDesk.Documents.Athena.EIFServices.Alrivik();
                EIFService.Url = this.txtEIFURL.Text;
                EIFService.HelloWorld();

                MessageBox.Show("Test Successful", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information );
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error ); 
            }
        }

        #endregion


    }
}
