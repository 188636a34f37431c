namespace Agora.Setup
{
    partial class frmUserProfile
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        private UserProfile oUserProfile;
        private bool IsRunningWithMONO;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvUserList = new System.Windows.Forms.ListView();
            this.colProfileName = new System.Windows.Forms.ColumnHeader();
            this.colProfileDesc = new System.Windows.Forms.ColumnHeader();
            this.cmdClose = new System.Windows.Forms.Button();
            this.cmdProfileRemove = new System.Windows.Forms.Button();
            this.cmdProfileEdit = new System.Windows.Forms.Button();
            this.cmdProfileAdd = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lvUserList
            // 
            this.lvUserList.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lvUserList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colProfileName,
            this.colProfileDesc});
            this.lvUserList.Location = new System.Drawing.Point(0, 0);
            this.lvUserList.Name = "lvUserList";
            this.lvUserList.Size = new System.Drawing.Size(412, 264);
            this.lvUserList.TabIndex = 1;
            this.lvUserList.UseCompatibleStateImageBehavior = false;
            this.lvUserList.View = System.Windows.Forms.View.Details;
            // 
            // colProfileName
            // 
            this.colProfileName.Text = "colProfileName";
            this.colProfileName.Width = 101;
            // 
            // colProfileDesc
            // 
            this.colProfileDesc.Text = "colProfileDesc";
            this.colProfileDesc.Width = 134;
            // 
            // cmdClose
            // 
            this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClose.Location = new System.Drawing.Point(323, 269);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(75, 21);
            this.cmdClose.TabIndex = 5;
            this.cmdClose.Tag = "@CLOSE";
            this.cmdClose.Text = "cmdClose";
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // cmdProfileRemove
            // 
            this.cmdProfileRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmdProfileRemove.Location = new System.Drawing.Point(162, 269);
            this.cmdProfileRemove.Name = "cmdProfileRemove";
            this.cmdProfileRemove.Size = new System.Drawing.Size(75, 21);
            this.cmdProfileRemove.TabIndex = 8;
            this.cmdProfileRemove.Tag = "@DELETE";
            this.cmdProfileRemove.Text = "-";
            this.cmdProfileRemove.Click += new System.EventHandler(this.cmdProfileRemove_Click);
            // 
            // cmdProfileEdit
            // 
            this.cmdProfileEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmdProfileEdit.Location = new System.Drawing.Point(81, 269);
            this.cmdProfileEdit.Name = "cmdProfileEdit";
            this.cmdProfileEdit.Size = new System.Drawing.Size(75, 21);
            this.cmdProfileEdit.TabIndex = 7;
            this.cmdProfileEdit.Tag = "@EDIT";
            this.cmdProfileEdit.Text = "...";
            this.cmdProfileEdit.Click += new System.EventHandler(this.cmdProfileEdit_Click);
            // 
            // cmdProfileAdd
            // 
            this.cmdProfileAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmdProfileAdd.Location = new System.Drawing.Point(0, 269);
            this.cmdProfileAdd.Name = "cmdProfileAdd";
            this.cmdProfileAdd.Size = new System.Drawing.Size(75, 21);
            this.cmdProfileAdd.TabIndex = 6;
            this.cmdProfileAdd.Tag = "@ADD";
            this.cmdProfileAdd.Text = "+";
            this.cmdProfileAdd.Click += new System.EventHandler(this.cmdProfileAdd_Click);
            // 
            // frmUserProfile
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
            this.ClientSize = new System.Drawing.Size(410, 293);
            this.Controls.Add(this.cmdProfileRemove);
            this.Controls.Add(this.cmdProfileEdit);
            this.Controls.Add(this.cmdProfileAdd);
            this.Controls.Add(this.cmdClose);
            this.Controls.Add(this.lvUserList);
            this.Name = "frmUserProfile";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "@USER_PROFILE";
            this.Text = "frmUserProfile";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ListView lvUserList;
        private System.Windows.Forms.Button cmdClose;
        private System.Windows.Forms.ColumnHeader colProfileName;
        private System.Windows.Forms.ColumnHeader colProfileDesc;
        private System.Windows.Forms.Button cmdProfileRemove;
        private System.Windows.Forms.Button cmdProfileEdit;
        private System.Windows.Forms.Button cmdProfileAdd;
    }
}
