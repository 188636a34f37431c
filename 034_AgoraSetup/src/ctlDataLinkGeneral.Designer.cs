namespace Agora.Setup
{
    partial class ctlDataLinkGeneral
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblDataLinkLocation = new System.Windows.Forms.Label();
            this.cbDataLinkLocation = new System.Windows.Forms.ComboBox();
            this.btDataLinkLocation = new System.Windows.Forms.Button();
            this.chkForceUpdate = new System.Windows.Forms.CheckBox();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.SuspendLayout();
            // 
            // lblDataLinkLocation
            // 
            this.lblDataLinkLocation.AutoSize = true;
            this.lblDataLinkLocation.Location = new System.Drawing.Point(20, 16);
            this.lblDataLinkLocation.Name = "lblDataLinkLocation";
            this.lblDataLinkLocation.Size = new System.Drawing.Size(89, 11);
            this.lblDataLinkLocation.TabIndex = 0;
            this.lblDataLinkLocation.Text = "DataLink Location";
            // 
            // cbDataLinkLocation
            // 
            this.cbDataLinkLocation.FormattingEnabled = true;
            this.cbDataLinkLocation.Location = new System.Drawing.Point(22, 30);
            this.cbDataLinkLocation.Name = "cbDataLinkLocation";
            this.cbDataLinkLocation.Size = new System.Drawing.Size(487, 19);
            this.cbDataLinkLocation.TabIndex = 1;
            this.cbDataLinkLocation.TextChanged += new System.EventHandler(this.cbDataLinkLocation_TextChanged);
            // 
            // btDataLinkLocation
            // 
            this.btDataLinkLocation.Image = Agora.Setup.Properties.Resources.folder;
            this.btDataLinkLocation.Location = new System.Drawing.Point(515, 27);
            this.btDataLinkLocation.Name = "btDataLinkLocation";
            this.btDataLinkLocation.Size = new System.Drawing.Size(36, 23);
            this.btDataLinkLocation.TabIndex = 2;
            this.btDataLinkLocation.UseVisualStyleBackColor = true;
            this.btDataLinkLocation.Click += new System.EventHandler(this.btDataLinkLocation_Click);
            // 
            // chkForceUpdate
            // 
            this.chkForceUpdate.AutoSize = true;
            this.chkForceUpdate.Location = new System.Drawing.Point(22, 55);
            this.chkForceUpdate.Name = "chkForceUpdate";
            this.chkForceUpdate.Size = new System.Drawing.Size(84, 15);
            this.chkForceUpdate.TabIndex = 3;
            this.chkForceUpdate.Text = "ForceUpdate";
            this.chkForceUpdate.UseVisualStyleBackColor = true;
            this.chkForceUpdate.CheckedChanged += new System.EventHandler(this.chkForceUpdate_CheckedChanged);
            // 
            // ctlDataLinkGeneral
            // 
            this.Controls.Add(this.chkForceUpdate);
            this.Controls.Add(this.btDataLinkLocation);
            this.Controls.Add(this.cbDataLinkLocation);
            this.Controls.Add(this.lblDataLinkLocation);
            this.Name = "ctlDataLinkGeneral";
            this.Size = new System.Drawing.Size(573, 241);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblDataLinkLocation;
        private System.Windows.Forms.ComboBox cbDataLinkLocation;
        private System.Windows.Forms.Button btDataLinkLocation;
        private System.Windows.Forms.CheckBox chkForceUpdate;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
    }
}
