namespace Agora.ReportDesk.Documents.Athena.ServerConfig
{
    partial class frmServerConfig
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.udIterationsSerialize = new System.Windows.Forms.NumericUpDown();
            this.lblSerialize = new System.Windows.Forms.Label();
            this.chkAllowSerialize = new System.Windows.Forms.CheckBox();
            this.lblDisk = new System.Windows.Forms.Label();
            this.udIterationsDisk = new System.Windows.Forms.NumericUpDown();
            this.udIterationsCompression = new System.Windows.Forms.NumericUpDown();
            this.lblCompression = new System.Windows.Forms.Label();
            this.udIdleTime = new System.Windows.Forms.NumericUpDown();
            this.label1 = new System.Windows.Forms.Label();
            this.gbWorkingFolder = new System.Windows.Forms.GroupBox();
            this.cmdAssistWorkingFolder = new System.Windows.Forms.Button();
            this.txtWorkingFolder = new System.Windows.Forms.TextBox();
            this.chkAllowDisk = new System.Windows.Forms.CheckBox();
            this.chkAllowCompression = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.udConnectionTimeout = new System.Windows.Forms.NumericUpDown();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.udConnectionPoolSize = new System.Windows.Forms.NumericUpDown();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cmdTest = new System.Windows.Forms.Button();
            this.txtEIFURL = new System.Windows.Forms.TextBox();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.panel1.SuspendLayout();
            this.groupBox5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udIterationsSerialize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udIterationsDisk)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udIterationsCompression)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udIdleTime)).BeginInit();
            this.gbWorkingFolder.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udConnectionTimeout)).BeginInit();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udConnectionPoolSize)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this.groupBox5);
            this.panel1.Controls.Add(this.groupBox2);
            this.panel1.Controls.Add(this.groupBox1);
            this.panel1.Location = new System.Drawing.Point(12, 12);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(436, 487);
            this.panel1.TabIndex = 0;
            // 
            // groupBox5
            // 
            this.groupBox5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox5.Controls.Add(this.udIterationsSerialize);
            this.groupBox5.Controls.Add(this.lblSerialize);
            this.groupBox5.Controls.Add(this.chkAllowSerialize);
            this.groupBox5.Controls.Add(this.lblDisk);
            this.groupBox5.Controls.Add(this.udIterationsDisk);
            this.groupBox5.Controls.Add(this.udIterationsCompression);
            this.groupBox5.Controls.Add(this.lblCompression);
            this.groupBox5.Controls.Add(this.udIdleTime);
            this.groupBox5.Controls.Add(this.label1);
            this.groupBox5.Controls.Add(this.gbWorkingFolder);
            this.groupBox5.Controls.Add(this.chkAllowDisk);
            this.groupBox5.Controls.Add(this.chkAllowCompression);
            this.groupBox5.Location = new System.Drawing.Point(5, 172);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(428, 310);
            this.groupBox5.TabIndex = 2;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "Report Storage Options";
            // 
            // udIterationsSerialize
            // 
            this.udIterationsSerialize.Enabled = false;
            this.udIterationsSerialize.Location = new System.Drawing.Point(37, 97);
            this.udIterationsSerialize.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.udIterationsSerialize.Name = "udIterationsSerialize";
            this.udIterationsSerialize.Size = new System.Drawing.Size(116, 20);
            this.udIterationsSerialize.TabIndex = 10;
            this.udIterationsSerialize.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // lblSerialize
            // 
            this.lblSerialize.AutoSize = true;
            this.lblSerialize.Enabled = false;
            this.lblSerialize.Location = new System.Drawing.Point(18, 81);
            this.lblSerialize.Name = "lblSerialize";
            this.lblSerialize.Size = new System.Drawing.Size(120, 13);
            this.lblSerialize.TabIndex = 11;
            this.lblSerialize.Text = "Iterations until serializied";
            // 
            // chkAllowSerialize
            // 
            this.chkAllowSerialize.AutoSize = true;
            this.chkAllowSerialize.Location = new System.Drawing.Point(9, 61);
            this.chkAllowSerialize.Name = "chkAllowSerialize";
            this.chkAllowSerialize.Size = new System.Drawing.Size(108, 17);
            this.chkAllowSerialize.TabIndex = 9;
            this.chkAllowSerialize.Text = "Allow serialization";
            this.chkAllowSerialize.UseVisualStyleBackColor = true;
            this.chkAllowSerialize.CheckedChanged += new System.EventHandler(this.chkAllowSerialize_CheckedChanged);
            // 
            // lblDisk
            // 
            this.lblDisk.AutoSize = true;
            this.lblDisk.Enabled = false;
            this.lblDisk.Location = new System.Drawing.Point(20, 205);
            this.lblDisk.Name = "lblDisk";
            this.lblDisk.Size = new System.Drawing.Size(140, 13);
            this.lblDisk.TabIndex = 8;
            this.lblDisk.Text = "Iterations until written to disk";
            // 
            // udIterationsDisk
            // 
            this.udIterationsDisk.Enabled = false;
            this.udIterationsDisk.Location = new System.Drawing.Point(39, 221);
            this.udIterationsDisk.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.udIterationsDisk.Name = "udIterationsDisk";
            this.udIterationsDisk.Size = new System.Drawing.Size(115, 20);
            this.udIterationsDisk.TabIndex = 0;
            this.udIterationsDisk.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // udIterationsCompression
            // 
            this.udIterationsCompression.Enabled = false;
            this.udIterationsCompression.Location = new System.Drawing.Point(36, 159);
            this.udIterationsCompression.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.udIterationsCompression.Name = "udIterationsCompression";
            this.udIterationsCompression.Size = new System.Drawing.Size(116, 20);
            this.udIterationsCompression.TabIndex = 0;
            this.udIterationsCompression.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // lblCompression
            // 
            this.lblCompression.AutoSize = true;
            this.lblCompression.Enabled = false;
            this.lblCompression.Location = new System.Drawing.Point(18, 143);
            this.lblCompression.Name = "lblCompression";
            this.lblCompression.Size = new System.Drawing.Size(134, 13);
            this.lblCompression.TabIndex = 7;
            this.lblCompression.Text = "Iterations until compression";
            // 
            // udIdleTime
            // 
            this.udIdleTime.Location = new System.Drawing.Point(21, 35);
            this.udIdleTime.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.udIdleTime.Name = "udIdleTime";
            this.udIdleTime.Size = new System.Drawing.Size(116, 20);
            this.udIdleTime.TabIndex = 0;
            this.udIdleTime.Value = new decimal(new int[] {
            30,
            0,
            0,
            0});
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 19);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(97, 13);
            this.label1.TabIndex = 6;
            this.label1.Text = "Idle time (Seconds)";
            // 
            // gbWorkingFolder
            // 
            this.gbWorkingFolder.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbWorkingFolder.Controls.Add(this.cmdAssistWorkingFolder);
            this.gbWorkingFolder.Controls.Add(this.txtWorkingFolder);
            this.gbWorkingFolder.Enabled = false;
            this.gbWorkingFolder.Location = new System.Drawing.Point(23, 247);
            this.gbWorkingFolder.Name = "gbWorkingFolder";
            this.gbWorkingFolder.Size = new System.Drawing.Size(399, 54);
            this.gbWorkingFolder.TabIndex = 2;
            this.gbWorkingFolder.TabStop = false;
            this.gbWorkingFolder.Text = "Working directory";
            // 
            // cmdAssistWorkingFolder
            // 
            this.cmdAssistWorkingFolder.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdAssistWorkingFolder.Enabled = false;
            this.cmdAssistWorkingFolder.Location = new System.Drawing.Point(369, 20);
            this.cmdAssistWorkingFolder.Name = "cmdAssistWorkingFolder";
            this.cmdAssistWorkingFolder.Size = new System.Drawing.Size(24, 22);
            this.cmdAssistWorkingFolder.TabIndex = 1;
            this.cmdAssistWorkingFolder.Text = "...";
            this.cmdAssistWorkingFolder.UseVisualStyleBackColor = true;
            this.cmdAssistWorkingFolder.Click += new System.EventHandler(this.cmdAssistWorkingFolder_Click);
            // 
            // txtWorkingFolder
            // 
            this.txtWorkingFolder.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtWorkingFolder.Enabled = false;
            this.txtWorkingFolder.Location = new System.Drawing.Point(9, 22);
            this.txtWorkingFolder.Name = "txtWorkingFolder";
            this.txtWorkingFolder.Size = new System.Drawing.Size(354, 20);
            this.txtWorkingFolder.TabIndex = 0;
            // 
            // chkAllowDisk
            // 
            this.chkAllowDisk.AutoSize = true;
            this.chkAllowDisk.Enabled = false;
            this.chkAllowDisk.Location = new System.Drawing.Point(9, 185);
            this.chkAllowDisk.Name = "chkAllowDisk";
            this.chkAllowDisk.Size = new System.Drawing.Size(130, 17);
            this.chkAllowDisk.TabIndex = 1;
            this.chkAllowDisk.Text = "Allow disk persistance";
            this.chkAllowDisk.UseVisualStyleBackColor = true;
            this.chkAllowDisk.CheckedChanged += new System.EventHandler(this.chkAllowDisk_CheckedChanged);
            // 
            // chkAllowCompression
            // 
            this.chkAllowCompression.AutoSize = true;
            this.chkAllowCompression.Enabled = false;
            this.chkAllowCompression.Location = new System.Drawing.Point(9, 123);
            this.chkAllowCompression.Name = "chkAllowCompression";
            this.chkAllowCompression.Size = new System.Drawing.Size(113, 17);
            this.chkAllowCompression.TabIndex = 0;
            this.chkAllowCompression.Text = "Allow compression";
            this.chkAllowCompression.UseVisualStyleBackColor = true;
            this.chkAllowCompression.CheckedChanged += new System.EventHandler(this.chkAllowCompression_CheckedChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.groupBox4);
            this.groupBox2.Controls.Add(this.groupBox3);
            this.groupBox2.Location = new System.Drawing.Point(5, 84);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(428, 82);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "EIF Services Settings";
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.udConnectionTimeout);
            this.groupBox4.Location = new System.Drawing.Point(217, 21);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(202, 52);
            this.groupBox4.TabIndex = 1;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Connection Timeout (minutes)";
            // 
            // udConnectionTimeout
            // 
            this.udConnectionTimeout.Location = new System.Drawing.Point(12, 19);
            this.udConnectionTimeout.Maximum = new decimal(new int[] {
            10000000,
            0,
            0,
            0});
            this.udConnectionTimeout.Name = "udConnectionTimeout";
            this.udConnectionTimeout.Size = new System.Drawing.Size(184, 20);
            this.udConnectionTimeout.TabIndex = 0;
            this.udConnectionTimeout.Value = new decimal(new int[] {
            50000,
            0,
            0,
            0});
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.udConnectionPoolSize);
            this.groupBox3.Location = new System.Drawing.Point(9, 21);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(202, 52);
            this.groupBox3.TabIndex = 0;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Connection Pool Size";
            // 
            // udConnectionPoolSize
            // 
            this.udConnectionPoolSize.Location = new System.Drawing.Point(12, 20);
            this.udConnectionPoolSize.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.udConnectionPoolSize.Name = "udConnectionPoolSize";
            this.udConnectionPoolSize.Size = new System.Drawing.Size(184, 20);
            this.udConnectionPoolSize.TabIndex = 0;
            this.udConnectionPoolSize.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.cmdTest);
            this.groupBox1.Controls.Add(this.txtEIFURL);
            this.groupBox1.Location = new System.Drawing.Point(3, 3);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(430, 76);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "EIF Services URL";
            // 
            // cmdTest
            // 
            this.cmdTest.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdTest.Location = new System.Drawing.Point(328, 46);
            this.cmdTest.Name = "cmdTest";
            this.cmdTest.Size = new System.Drawing.Size(96, 23);
            this.cmdTest.TabIndex = 1;
            this.cmdTest.Text = "Test";
            this.cmdTest.UseVisualStyleBackColor = true;
            this.cmdTest.Click += new System.EventHandler(this.cmdTest_Click);
            // 
            // txtEIFURL
            // 
            this.txtEIFURL.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtEIFURL.Location = new System.Drawing.Point(11, 20);
            this.txtEIFURL.Name = "txtEIFURL";
            this.txtEIFURL.Size = new System.Drawing.Size(413, 20);
            this.txtEIFURL.TabIndex = 0;
            // 
            // frmServerConfig
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(460, 511);
            this.Controls.Add(this.panel1);
            this.Name = "frmServerConfig";
            this.Text = "frmServerConfig";
            this.panel1.ResumeLayout(false);
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udIterationsSerialize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udIterationsDisk)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udIterationsCompression)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udIdleTime)).EndInit();
            this.gbWorkingFolder.ResumeLayout(false);
            this.gbWorkingFolder.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.udConnectionTimeout)).EndInit();
            this.groupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.udConnectionPoolSize)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.GroupBox groupBox5;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.NumericUpDown udConnectionTimeout;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.NumericUpDown udConnectionPoolSize;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button cmdTest;
        private System.Windows.Forms.TextBox txtEIFURL;
        private System.Windows.Forms.NumericUpDown udIterationsCompression;
        private System.Windows.Forms.GroupBox gbWorkingFolder;
        private System.Windows.Forms.CheckBox chkAllowDisk;
        private System.Windows.Forms.CheckBox chkAllowCompression;
        private System.Windows.Forms.NumericUpDown udIterationsDisk;
        private System.Windows.Forms.NumericUpDown udIdleTime;
        private System.Windows.Forms.Button cmdAssistWorkingFolder;
        private System.Windows.Forms.TextBox txtWorkingFolder;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private System.Windows.Forms.NumericUpDown udIterationsSerialize;
        private System.Windows.Forms.Label lblSerialize;
        private System.Windows.Forms.CheckBox chkAllowSerialize;
        private System.Windows.Forms.Label lblDisk;
        private System.Windows.Forms.Label lblCompression;
        private System.Windows.Forms.Label label1;
    }
}
