namespace Agora.Setup
{
    partial class ctlUserProfileProductViews
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Button cmdEdit;
        private System.Windows.Forms.ListView lvProductViews;
        private System.Windows.Forms.ColumnHeader colProductViewCode;
        private System.Windows.Forms.ColumnHeader colProductViewDescription;

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem2 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem3 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem4 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem5 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem6 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem7 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem8 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem9 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem10 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem11 = new System.Windows.Forms.ListViewItem("");
            this.cmdEdit = new System.Windows.Forms.Button();
            this.lvProductViews = new System.Windows.Forms.ListView();
            this.colProductViewCode = new System.Windows.Forms.ColumnHeader();
            this.colProductViewDescription = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // cmdEdit
            // 
            this.cmdEdit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmdEdit.Location = new System.Drawing.Point(3, 188);
            this.cmdEdit.Name = "cmdEdit";
            this.cmdEdit.Size = new System.Drawing.Size(75, 25);
            this.cmdEdit.TabIndex = 1;
            this.cmdEdit.Tag = "@EDIT";
            this.cmdEdit.Text = "Edit";
            // 
            // lvProductViews
            // 
            this.lvProductViews.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lvProductViews.CheckBoxes = true;
            this.lvProductViews.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colProductViewCode,
            this.colProductViewDescription});


            listViewItem1.StateImageIndex = 0;
            listViewItem2.StateImageIndex = 0;
            listViewItem3.StateImageIndex = 0;
            listViewItem4.StateImageIndex = 0;
            listViewItem5.StateImageIndex = 0;
            listViewItem6.StateImageIndex = 0;
            listViewItem7.StateImageIndex = 0;
            listViewItem8.StateImageIndex = 0;
            listViewItem9.StateImageIndex = 0;
            listViewItem10.StateImageIndex = 0;
            listViewItem11.StateImageIndex = 0;
            this.lvProductViews.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1,
            listViewItem2,
            listViewItem3,
            listViewItem4,
            listViewItem5,
            listViewItem6,
            listViewItem7,
            listViewItem8,
            listViewItem9,
            listViewItem10,
            listViewItem11});
            this.lvProductViews.Location = new System.Drawing.Point(3, -1);
            this.lvProductViews.Name = "lvProductViews";
            this.lvProductViews.Size = new System.Drawing.Size(195, 183);
            this.lvProductViews.TabIndex = 0;
            this.lvProductViews.UseCompatibleStateImageBehavior = false;
            this.lvProductViews.View = System.Windows.Forms.View.Details;
            // 
            // colProductViewCode
            // 
            this.colProductViewCode.Text = "Code";
            this.colProductViewCode.Width = 100;
            // 
            // colProductViewDescription
            // 
            this.colProductViewDescription.Text = "Description";
            this.colProductViewDescription.Width = 120;
            // 
            // ctlUserProfileProductViews
            // 
            this.AutoSize = true;
            this.Controls.Add(this.lvProductViews);
            this.Controls.Add(this.cmdEdit);
            this.Name = "ctlUserProfileProductViews";
            this.Size = new System.Drawing.Size(198, 216);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
