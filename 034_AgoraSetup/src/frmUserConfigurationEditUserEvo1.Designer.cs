namespace Agora.Setup
{
    partial class frmUserConfigurationEditUserEvo1
    {
        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.ListView lvUserConfigSelection;
        private System.Windows.Forms.ColumnHeader colUserConfigurationOptions;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.Button cmdOK;

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.lvUserConfigSelection = new System.Windows.Forms.ListView();
            this.colUserConfigurationOptions = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdOK = new System.Windows.Forms.Button();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.lvUserConfigSelection);
            this.splitContainer1.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.panel1);
            this.splitContainer1.Panel2.Controls.Add(this.cmdCancel);
            this.splitContainer1.Panel2.Controls.Add(this.cmdOK);
            this.splitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.splitContainer1.Size = new System.Drawing.Size(644, 515);
            this.splitContainer1.SplitterDistance = 167;
            this.splitContainer1.TabIndex = 16;
            // 
            // lvUserConfigSelection
            // 
            this.lvUserConfigSelection.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colUserConfigurationOptions});
            this.lvUserConfigSelection.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvUserConfigSelection.Location = new System.Drawing.Point(0, 0);
            this.lvUserConfigSelection.MultiSelect = false;
            this.lvUserConfigSelection.Name = "lvUserConfigSelection";
            this.lvUserConfigSelection.Size = new System.Drawing.Size(167, 515);
            this.lvUserConfigSelection.TabIndex = 16;
            this.lvUserConfigSelection.UseCompatibleStateImageBehavior = false;
            this.lvUserConfigSelection.View = System.Windows.Forms.View.Details;
            // 
            // colUserConfigurationOptions
            // 
            this.colUserConfigurationOptions.Text = "Options";
            this.colUserConfigurationOptions.Width = 200;
            // 
            // panel1
            // 
            this.panel1.AutoScroll = true;
            this.panel1.Location = new System.Drawing.Point(3, 3);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(467, 471);
            this.panel1.TabIndex = 4;
            // 
            // cmdCancel
            // 
            this.cmdCancel.Location = new System.Drawing.Point(390, 483);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.TabIndex = 3;
            this.cmdCancel.Text = "Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // cmdOK
            // 
            this.cmdOK.Location = new System.Drawing.Point(309, 483);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 23);
            this.cmdOK.TabIndex = 2;
            this.cmdOK.Text = "OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // frmUserConfigurationEditUserEvo1
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
            this.ClientSize = new System.Drawing.Size(644, 515);
            this.Controls.Add(this.splitContainer1);
            this.Name = "frmUserConfigurationEditUserEvo1";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "@USER_DETAILS";
            this.Text = "frmUserConfigurationEditUserEvo1";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
