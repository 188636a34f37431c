namespace AlnoLix.Admin.SnapIn.CosCreationWizard
{
  partial class SqlSelectDatabaseFilePage
  {
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Label lblActionDescription;
    private System.Windows.Forms.Label lblAction;
    private System.Windows.Forms.Panel pnlAction;
    private System.Windows.Forms.RadioButton rdoCreateEmptyDatabase;
    private System.Windows.Forms.Button btnBrowseForMDF;
    private System.Windows.Forms.TextBox txtBrowseForMDF;
    private System.Windows.Forms.RadioButton rdoCreateFullDatabase;
    private System.Windows.Forms.TextBox txtBrowseForScript;
    private System.Windows.Forms.Button btnBrowseForScript;
    private System.Windows.Forms.ErrorProvider errorProviderScriptFile;
    private System.Windows.Forms.ErrorProvider errorProviderMdfFile;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Component Designer generated code

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SqlSelectDatabaseFilePage));
      this.lblActionDescription = new System.Windows.Forms.Label();
      this.lblAction = new System.Windows.Forms.Label();
      this.pnlAction = new System.Windows.Forms.Panel();
      this.rdoCreateEmptyDatabase = new System.Windows.Forms.RadioButton();
      this.btnBrowseForMDF = new System.Windows.Forms.Button();
      this.txtBrowseForMDF = new System.Windows.Forms.TextBox();
      this.rdoCreateFullDatabase = new System.Windows.Forms.RadioButton();
      this.txtBrowseForScript = new System.Windows.Forms.TextBox();
      this.btnBrowseForScript = new System.Windows.Forms.Button();
      this.errorProviderScriptFile = new System.Windows.Forms.ErrorProvider(this.components);
      this.errorProviderMdfFile = new System.Windows.Forms.ErrorProvider(this.components);
      ((System.ComponentModel.ISupportInitialize)(this.errorProviderScriptFile)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.errorProviderMdfFile)).BeginInit();
      this.SuspendLayout();
      // 
      // lblActionDescription
      // 
      this.lblActionDescription.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.lblActionDescription.BackColor = System.Drawing.Color.White;
      this.lblActionDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.lblActionDescription.Location = new System.Drawing.Point(16, 24);
      this.lblActionDescription.Name = "lblActionDescription";
      this.lblActionDescription.Size = new System.Drawing.Size(538, 46);
      this.lblActionDescription.TabIndex = 11;
      this.lblActionDescription.Text = "Choose the file for the creation of the Repository database.";
      // 
      // lblAction
      // 
      this.lblAction.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.lblAction.BackColor = System.Drawing.Color.White;
      this.lblAction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
      this.lblAction.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.lblAction.Location = new System.Drawing.Point(8, 8);
      this.lblAction.Name = "lblAction";
      this.lblAction.Size = new System.Drawing.Size(547, 19);
      this.lblAction.TabIndex = 10;
      this.lblAction.Text = "Choose File for the Creation of the Database";
      this.lblAction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // pnlAction
      // 
      this.pnlAction.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.pnlAction.BackColor = System.Drawing.Color.White;
      this.pnlAction.Location = new System.Drawing.Point(0, 0);
      this.pnlAction.Name = "pnlAction";
      this.pnlAction.Size = new System.Drawing.Size(648, 72);
      this.pnlAction.TabIndex = 9;
      // 
      // rdoCreateEmptyDatabase
      // 
      this.rdoCreateEmptyDatabase.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.rdoCreateEmptyDatabase.CheckAlign = System.Drawing.ContentAlignment.TopLeft;
      this.rdoCreateEmptyDatabase.Checked = true;
      this.rdoCreateEmptyDatabase.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.rdoCreateEmptyDatabase.Location = new System.Drawing.Point(16, 88);
      this.rdoCreateEmptyDatabase.Name = "rdoCreateEmptyDatabase";
      this.rdoCreateEmptyDatabase.Size = new System.Drawing.Size(538, 74);
      this.rdoCreateEmptyDatabase.TabIndex = 4;
      this.rdoCreateEmptyDatabase.TabStop = true;
      this.rdoCreateEmptyDatabase.Text = "Creates an &empty Repository database. Enter the path to the file 'BSA Initial SQL Server.sql' that the Repository database will be created from.";
      this.rdoCreateEmptyDatabase.TextAlign = System.Drawing.ContentAlignment.TopLeft;
      this.rdoCreateEmptyDatabase.CheckedChanged += new System.EventHandler(this.rdoCreateEmptyDatabase_CheckedChanged);
      // 
      // btnBrowseForMDF
      // 
      this.btnBrowseForMDF.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.btnBrowseForMDF.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.btnBrowseForMDF.Location = new System.Drawing.Point(512, 304);
      this.btnBrowseForMDF.Name = "btnBrowseForMDF";
      this.btnBrowseForMDF.Size = new System.Drawing.Size(29, 23);
      this.btnBrowseForMDF.TabIndex = 9;
      this.btnBrowseForMDF.Click += new System.EventHandler(this.btnBrowseForMDF_Click);
      // 
      // txtBrowseForMDF
      // 
      this.txtBrowseForMDF.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.txtBrowseForMDF.Location = new System.Drawing.Point(32, 304);
      this.txtBrowseForMDF.Name = "txtBrowseForMDF";
      this.txtBrowseForMDF.Size = new System.Drawing.Size(471, 20);
      this.txtBrowseForMDF.TabIndex = 8;
      // 
      // rdoCreateFullDatabase
      // 
      this.rdoCreateFullDatabase.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.rdoCreateFullDatabase.CheckAlign = System.Drawing.ContentAlignment.TopLeft;
      this.rdoCreateFullDatabase.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.rdoCreateFullDatabase.Location = new System.Drawing.Point(16, 216);
      this.rdoCreateFullDatabase.Name = "rdoCreateFullDatabase";
      this.rdoCreateFullDatabase.Size = new System.Drawing.Size(519, 74);
      this.rdoCreateFullDatabase.TabIndex = 7;
      this.rdoCreateFullDatabase.Text = "Creates a Repository database &with data. Enter the path to the *.mdf file that the Repository database will be created from.";
      this.rdoCreateFullDatabase.TextAlign = System.Drawing.ContentAlignment.TopLeft;
      this.rdoCreateFullDatabase.CheckedChanged += new System.EventHandler(this.rdoCreateFullDatabase_CheckedChanged);
      // 
      // txtBrowseForScript
      // 
      this.txtBrowseForScript.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                  | System.Windows.Forms.AnchorStyles.Right)));
      this.txtBrowseForScript.Location = new System.Drawing.Point(32, 176);
      this.txtBrowseForScript.Name = "txtBrowseForScript";
      this.txtBrowseForScript.Size = new System.Drawing.Size(471, 20);
      this.txtBrowseForScript.TabIndex = 5;
      // 
      // btnBrowseForScript
      // 
      this.btnBrowseForScript.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
      this.btnBrowseForScript.ImeMode = System.Windows.Forms.ImeMode.NoControl;
      this.btnBrowseForScript.Location = new System.Drawing.Point(512, 176);
      this.btnBrowseForScript.Name = "btnBrowseForScript";
      this.btnBrowseForScript.Size = new System.Drawing.Size(29, 23);
      this.btnBrowseForScript.TabIndex = 6;
      this.btnBrowseForScript.Click += new System.EventHandler(this.btnBrowseForScript_Click);
      // 
      // errorProviderScriptFile
      // 
      this.errorProviderScriptFile.ContainerControl = this;
      this.errorProviderScriptFile.Icon = ((System.Drawing.Icon)(resources.GetObject("errorProviderScriptFile.Icon")));
      // 
      // errorProviderMdfFile
      // 
      this.errorProviderMdfFile.ContainerControl = this;
      this.errorProviderMdfFile.Icon = ((System.Drawing.Icon)(resources.GetObject("errorProviderMdfFile.Icon")));
      // 
      // SqlSelectDatabaseFilePage
      // 
      this.Controls.Add(this.btnBrowseForMDF);
      this.Controls.Add(this.txtBrowseForMDF);
      this.Controls.Add(this.rdoCreateFullDatabase);
      this.Controls.Add(this.txtBrowseForScript);
      this.Controls.Add(this.btnBrowseForScript);
      this.Controls.Add(this.rdoCreateEmptyDatabase);
      this.Controls.Add(this.lblActionDescription);
      this.Controls.Add(this.lblAction);
      this.Controls.Add(this.pnlAction);
      this.Name = "SqlSelectDatabaseFilePage";
      this.Size = new System.Drawing.Size(640, 344);
      ((System.ComponentModel.ISupportInitialize)(this.errorProviderScriptFile)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.errorProviderMdfFile)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion
  }
}
