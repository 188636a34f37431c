namespace Agora.Setup
{
    partial class ctlUserProfileProductOptions
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.TreeView tvProductOptions;
        private System.Windows.Forms.ContextMenu menuOptions;

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            // check box tree view
            this.tvProductOptions = new System.Windows.Forms.TreeView();
            // context menu
            this.menuOptions = new System.Windows.Forms.ContextMenu();
            this.SuspendLayout();
            //
            // tree view check boxs
            //
            this.tvProductOptions.CheckBoxes = true; // check boxs for tree view
            this.tvProductOptions.ContextMenu = this.menuOptions;
            this.tvProductOptions.Location = new System.Drawing.Point(0, 0);
            this.tvProductOptions.Name = "tvProductOptions";
            this.tvProductOptions.ShowRootLines = false; // do not show root lines
            this.tvProductOptions.Size = new System.Drawing.Size(94, 169);
            this.tvProductOptions.TabIndex = 0;
            //
            // product options
            //
            this.Controls.Add(this.tvProductOptions);
            this.Name = "ctlUserProfileProductOptions";
            this.Size = new System.Drawing.Size(360, 344);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
