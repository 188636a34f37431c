namespace Agora.Setup
{
    partial class frmMultiProfileEdit
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.TreeNode treeNode6 = new System.Windows.Forms.TreeNode("User Details");
            System.Windows.Forms.TreeNode treeNode7 = new System.Windows.Forms.TreeNode("Access Tables");
            System.Windows.Forms.TreeNode treeNode8 = new System.Windows.Forms.TreeNode("Options");
            System.Windows.Forms.TreeNode treeNode9 = new System.Windows.Forms.TreeNode("Product Views");
            System.Windows.Forms.TreeNode treeNode10 = new System.Windows.Forms.TreeNode("Transaction Limits");
            System.Windows.Forms.TreeNode treeNode11 = new System.Windows.Forms.TreeNode("SS4", new System.Windows.Forms.TreeNode[] {
            treeNode6,
            treeNode7,
            treeNode8,
            treeNode9,
            treeNode10});
            System.Windows.Forms.TreeNode treeNode12 = new System.Windows.Forms.TreeNode("User Details");
            System.Windows.Forms.TreeNode treeNode13 = new System.Windows.Forms.TreeNode("Access Tables");
            System.Windows.Forms.TreeNode treeNode14 = new System.Windows.Forms.TreeNode("Options");
            System.Windows.Forms.TreeNode treeNode15 = new System.Windows.Forms.TreeNode("Product Views");
            System.Windows.Forms.TreeNode treeNode16 = new System.Windows.Forms.TreeNode("Transaction Limits");
            System.Windows.Forms.TreeNode treeNode17 = new System.Windows.Forms.TreeNode("SS5", new System.Windows.Forms.TreeNode[] {
            treeNode12,
            treeNode13,
            treeNode14,
            treeNode15,
            treeNode16});
            System.Windows.Forms.TreeNode treeNode18 = new System.Windows.Forms.TreeNode("Products", new System.Windows.Forms.TreeNode[] {
            treeNode11,
            treeNode17});
            System.Windows.Forms.TreeNode treeNode19 = new System.Windows.Forms.TreeNode("Vision XL");
            System.Windows.Forms.TreeNode treeNode20 = new System.Windows.Forms.TreeNode("Vision Word");
            System.Windows.Forms.TreeNode treeNode21 = new System.Windows.Forms.TreeNode("Vision Executive");
            System.Windows.Forms.TreeNode treeNode22 = new System.Windows.Forms.TreeNode("Alert");
            System.Windows.Forms.TreeNode treeNode23 = new System.Windows.Forms.TreeNode("Vision Applications", new System.Windows.Forms.TreeNode[] {
            treeNode19,
            treeNode20,
            treeNode21,
            treeNode22});
            System.Windows.Forms.TreeNode treeNode24 = new System.Windows.Forms.TreeNode("Other");
            this.propertyGrid1 = new System.Windows.Forms.PropertyGrid();
            this.tvOptionsSelection = new System.Windows.Forms.TreeView();
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // propertyGrid1
            // 
            this.propertyGrid1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.propertyGrid1.Location = new System.Drawing.Point(135, 0);
            this.propertyGrid1.Name = "propertyGrid1";
            this.propertyGrid1.Size = new System.Drawing.Size(351, 371);
            this.propertyGrid1.TabIndex = 0;
            // 
            // tvOptionsSelection
            // 
            this.tvOptionsSelection.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.tvOptionsSelection.Location = new System.Drawing.Point(-2, 0);
            this.tvOptionsSelection.Name = "tvOptionsSelection";
            treeNode6.Name = "";
            treeNode6.Text = "User Details";
            treeNode7.Name = "";
            treeNode7.Text = "Access Tables";
            treeNode8.Name = "";
            treeNode8.Text = "Options";
            treeNode9.Name = "";
            treeNode9.Text = "Product Views";
            treeNode10.Name = "";
            treeNode10.Text = "Transaction Limits";
            treeNode11.Name = "";
            treeNode11.Text = "SS4";
            treeNode12.Name = "";
            treeNode12.Text = "User Details";
            treeNode13.Name = "";
            treeNode13.Text = "Access Tables";
            treeNode14.Name = "";
            treeNode14.Text = "Options";
            treeNode15.Name = "";
            treeNode15.Text = "Product Views";
            treeNode16.Name = "";
            treeNode16.Text = "Transaction Limits";
            treeNode17.Name = "";
            treeNode17.Text = "SS5";
            treeNode18.Name = "";
            treeNode18.Text = "Products";
            treeNode19.Name = "";
            treeNode19.Text = "Vision XL";
            treeNode20.Name = "";
            treeNode20.Text = "Vision Word";
            treeNode21.Name = "";
            treeNode21.Text = "Vision Executive";
            treeNode22.Name = "";
            treeNode22.Text = "Alert";
            treeNode23.Name = "";
            treeNode23.Text = "Vision Applications";
            treeNode24.Name = "";
            treeNode24.Text = "Other";
            this.tvOptionsSelection.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode18,
            treeNode23,
            treeNode24});
            this.tvOptionsSelection.Size = new System.Drawing.Size(137, 407);
            this.tvOptionsSelection.TabIndex = 9;
            this.tvOptionsSelection.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvOptionsSelection_AfterSelect);
            // 
            // cmdOK
            // 
            this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdOK.Location = new System.Drawing.Point(319, 376);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 21);
            this.cmdOK.TabIndex = 11;
            this.cmdOK.Tag = "@OK";
            this.cmdOK.Text = "cmdOK";
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(400, 375);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 21);
            this.cmdCancel.TabIndex = 10;
            this.cmdCancel.Tag = "@CANCEL";
            this.cmdCancel.Text = "cmdCancel";
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            // 
            // frmMultiProfileEdit
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 11F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(487, 406);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.tvOptionsSelection);
            this.Controls.Add(this.propertyGrid1);
            this.MinimumSize = new System.Drawing.Size(321, 440);
            this.Name = "frmMultiProfileEdit";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "@USER_PROFILE";
            this.Text = "frmMultiProfileEdit";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.PropertyGrid propertyGrid1;
        private System.Windows.Forms.TreeView tvOptionsSelection;
        private System.Windows.Forms.Button cmdOK;
        private System.Windows.Forms.Button cmdCancel;
    }
}
