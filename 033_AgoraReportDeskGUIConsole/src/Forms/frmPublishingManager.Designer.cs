namespace Agora.ReportDesk.GUI.Console.Forms
{
    partial class frmPublishingManager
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPublishingManager));
            this.cmdClose = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.lvPublishing = new System.Windows.Forms.ListView();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.cmdRemove = new System.Windows.Forms.Button();
            this.cmdCleanUp = new System.Windows.Forms.Button();
            this.rtbStatus = new System.Windows.Forms.RichTextBox();
            this.SuspendLayout();
            // 
            // cmdClose
            // 
            this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClose.Location = new System.Drawing.Point(601, 9);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(102, 27);
            this.cmdClose.TabIndex = 1;
            this.cmdClose.Tag = "@CLOSE&";
            this.cmdClose.Text = "_Close";
            this.cmdClose.UseVisualStyleBackColor = true;
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.Location = new System.Drawing.Point(601, 42);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(102, 27);
            this.cmdCancel.TabIndex = 2;
            this.cmdCancel.Tag = "@ABORT&";
            this.cmdCancel.Text = "_Abort";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // lvPublishing
            // 
            this.lvPublishing.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lvPublishing.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader5,
            this.columnHeader1});
            this.lvPublishing.FullRowSelect = true;
            this.lvPublishing.HideSelection = false;
            this.lvPublishing.Location = new System.Drawing.Point(6, 9);
            this.lvPublishing.MultiSelect = false;
            this.lvPublishing.Name = "lvPublishing";
            this.lvPublishing.Size = new System.Drawing.Size(584, 129);
            this.lvPublishing.TabIndex = 5;
            this.lvPublishing.UseCompatibleStateImageBehavior = false;
            this.lvPublishing.View = System.Windows.Forms.View.Details;
            this.lvPublishing.DoubleClick += new System.EventHandler(this.lvPublishing_DoubleClick);
            this.lvPublishing.SelectedIndexChanged += new System.EventHandler(this.lvPublishing_SelectedIndexChanged);
            // 
            // columnHeader2
            // 
            this.columnHeader2.Tag = "@TITLE";
            this.columnHeader2.Text = "Title";
            this.columnHeader2.Width = 103;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Tag = "@STATUS";
            this.columnHeader3.Text = "Status";
            this.columnHeader3.Width = 104;
            // 
            // columnHeader5
            // 
            this.columnHeader5.Tag = "@PROGRESS";
            this.columnHeader5.Text = "Progress";
            this.columnHeader5.Width = 76;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Tag = "@MESSAGE";
            this.columnHeader1.Text = "Message";
            this.columnHeader1.Width = 296;
            // 
            // cmdRemove
            // 
            this.cmdRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdRemove.Location = new System.Drawing.Point(601, 75);
            this.cmdRemove.Name = "cmdRemove";
            this.cmdRemove.Size = new System.Drawing.Size(101, 27);
            this.cmdRemove.TabIndex = 6;
            this.cmdRemove.Tag = "@REMOVE&";
            this.cmdRemove.Text = "_Remove";
            this.cmdRemove.UseVisualStyleBackColor = true;
            this.cmdRemove.Click += new System.EventHandler(this.cmdRemove_Click);
            // 
            // cmdCleanUp
            // 
            this.cmdCleanUp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCleanUp.Location = new System.Drawing.Point(602, 108);
            this.cmdCleanUp.Name = "cmdCleanUp";
            this.cmdCleanUp.Size = new System.Drawing.Size(101, 27);
            this.cmdCleanUp.TabIndex = 7;
            this.cmdCleanUp.Tag = "@DATA_CLEAN_UP  &U";
            this.cmdCleanUp.Text = "_Clean Up";
            this.cmdCleanUp.UseVisualStyleBackColor = true;
            this.cmdCleanUp.Click += new System.EventHandler(this.cmdCleanUp_Click);
            // 
            // rtbStatus
            // 
            this.rtbStatus.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rtbStatus.Location = new System.Drawing.Point(6, 144);
            this.rtbStatus.Name = "rtbStatus";
            this.rtbStatus.ReadOnly = true;
            this.rtbStatus.Size = new System.Drawing.Size(583, 84);
            this.rtbStatus.TabIndex = 8;
            this.rtbStatus.Text = "";
            // 
            // frmPublishingManager
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(708, 235);
            this.Controls.Add(this.rtbStatus);
            this.Controls.Add(this.cmdCleanUp);
            this.Controls.Add(this.cmdRemove);
            this.Controls.Add(this.lvPublishing);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdClose);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(301, 206);
            this.Name = "frmPublishingManager";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Publishing Manager";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmPublishingManager_FormClosing);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button cmdClose;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.ListView lvPublishing;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.Button cmdRemove;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.Button cmdCleanUp;
        private System.Windows.Forms.RichTextBox rtbStatus;
    }
}
