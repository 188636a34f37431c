namespace Agora.Setup
{
    partial class ctlUserProfileProductTransLimit
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ctlUserProfileProductTransLimit
            // 
            this.Name = "ctlUserProfileProductTransLimit";
            this.Size = new System.Drawing.Size(376, 328);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
