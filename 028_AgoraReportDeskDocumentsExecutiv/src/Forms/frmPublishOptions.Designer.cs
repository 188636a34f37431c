namespace Agora.ReportDesk.Documents.Executive.Forms
{
	partial class frmPublishOptions
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPublishOptions));
			this.tcStatic = new System.Windows.Forms.TabControl();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.chkPublishEveryNamedRange = new System.Windows.Forms.CheckBox();
			this.tvSelection = new System.Windows.Forms.TreeView();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.chkPublishEveryThing = new System.Windows.Forms.CheckBox();
			this.tabPage2 = new System.Windows.Forms.TabPage();
			this.chkEnableDrillThrough = new System.Windows.Forms.CheckBox();
			this.chkAllowExpandCollapse = new System.Windows.Forms.CheckBox();
			this.chkPublishFooters = new System.Windows.Forms.CheckBox();
			this.chkPublishHeaders = new System.Windows.Forms.CheckBox();
			this.chkShowColumnHeaders = new System.Windows.Forms.CheckBox();
			this.chkShowRowHeaders = new System.Windows.Forms.CheckBox();
			this.tabPage3 = new System.Windows.Forms.TabPage();
			this.gbColumnPaging = new System.Windows.Forms.GroupBox();
			this.udColumnsTillBreak = new System.Windows.Forms.NumericUpDown();
			this.gbRowPaging = new System.Windows.Forms.GroupBox();
			this.udRowsTillBreak = new System.Windows.Forms.NumericUpDown();
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.tcStatic.SuspendLayout();
			this.tabPage1.SuspendLayout();
			this.tabPage2.SuspendLayout();
			this.tabPage3.SuspendLayout();
			this.gbColumnPaging.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.udColumnsTillBreak)).BeginInit();
			this.gbRowPaging.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.udRowsTillBreak)).BeginInit();
			this.SuspendLayout();
			// 
			// tcStatic
			// 
			this.tcStatic.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.tcStatic.Controls.Add(this.tabPage1);
			this.tcStatic.Controls.Add(this.tabPage2);
			this.tcStatic.Controls.Add(this.tabPage3);
			this.tcStatic.Location = new System.Drawing.Point(12, 12);
			this.tcStatic.Name = "tcStatic";
			this.tcStatic.SelectedIndex = 0;
			this.tcStatic.Size = new System.Drawing.Size(295, 262);
			this.tcStatic.TabIndex = 0;
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.Add(this.chkPublishEveryNamedRange);
			this.tabPage1.Controls.Add(this.tvSelection);
			this.tabPage1.Controls.Add(this.chkPublishEveryThing);
			this.tabPage1.Location = new System.Drawing.Point(4, 22);
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage1.Size = new System.Drawing.Size(287, 236);
			this.tabPage1.TabIndex = 0;
			this.tabPage1.Tag = "@SELECTION";
			this.tabPage1.Text = "Selection";
			this.tabPage1.UseVisualStyleBackColor = true;
			// 
			// chkPublishEveryNamedRange
			// 
			this.chkPublishEveryNamedRange.AutoSize = true;
			this.chkPublishEveryNamedRange.Location = new System.Drawing.Point(9, 29);
			this.chkPublishEveryNamedRange.Name = "chkPublishEveryNamedRange";
			this.chkPublishEveryNamedRange.Size = new System.Drawing.Size(162, 17);
			this.chkPublishEveryNamedRange.TabIndex = 1;
			this.chkPublishEveryNamedRange.Tag = "@PUBLISH_EV_NMR";
			this.chkPublishEveryNamedRange.Text = "Publish Every Named Range";
			this.chkPublishEveryNamedRange.UseVisualStyleBackColor = true;
			this.chkPublishEveryNamedRange.CheckedChanged += new System.EventHandler(this.chkPublishEveryNamedRange_CheckedChanged);
			// 
			// tvSelection
			// 
			this.tvSelection.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.tvSelection.CheckBoxes = true;
			this.tvSelection.ImageIndex = 0;
			this.tvSelection.ImageList = this.imageList1;
			this.tvSelection.Location = new System.Drawing.Point(9, 52);
			this.tvSelection.Name = "tvSelection";
			this.tvSelection.SelectedImageIndex = 0;
			this.tvSelection.Size = new System.Drawing.Size(272, 178);
			this.tvSelection.TabIndex = 2;
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "Archive");
			this.imageList1.Images.SetKeyName(1, "Primary");
			this.imageList1.Images.SetKeyName(2, "Filter");
			this.imageList1.Images.SetKeyName(3, "Expand");
			this.imageList1.Images.SetKeyName(4, "Drilldown");
			this.imageList1.Images.SetKeyName(5, "Breakout");
			this.imageList1.Images.SetKeyName(6, "BreakoutHeader");
			this.imageList1.Images.SetKeyName(7, "Workbook");
			this.imageList1.Images.SetKeyName(8, "Transactions");
			this.imageList1.Images.SetKeyName(9, "Cube");
			this.imageList1.Images.SetKeyName(10, "NamedRange");
			// 
			// chkPublishEveryThing
			// 
			this.chkPublishEveryThing.AutoSize = true;
			this.chkPublishEveryThing.Checked = true;
			this.chkPublishEveryThing.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkPublishEveryThing.Location = new System.Drawing.Point(9, 6);
			this.chkPublishEveryThing.Name = "chkPublishEveryThing";
			this.chkPublishEveryThing.Size = new System.Drawing.Size(121, 17);
			this.chkPublishEveryThing.TabIndex = 0;
			this.chkPublishEveryThing.Tag = "@PUBLISH_EV_SHT";
			this.chkPublishEveryThing.Text = "Publish Every Sheet";
			this.chkPublishEveryThing.UseVisualStyleBackColor = true;
			this.chkPublishEveryThing.CheckedChanged += new System.EventHandler(this.chkPublishEveryThing_CheckedChanged);
			// 
			// tabPage2
			// 
			this.tabPage2.Controls.Add(this.chkEnableDrillThrough);
			this.tabPage2.Controls.Add(this.chkAllowExpandCollapse);
			this.tabPage2.Controls.Add(this.chkPublishFooters);
			this.tabPage2.Controls.Add(this.chkPublishHeaders);
			this.tabPage2.Controls.Add(this.chkShowColumnHeaders);
			this.tabPage2.Controls.Add(this.chkShowRowHeaders);
			this.tabPage2.Location = new System.Drawing.Point(4, 22);
			this.tabPage2.Name = "tabPage2";
			this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage2.Size = new System.Drawing.Size(287, 236);
			this.tabPage2.TabIndex = 1;
			this.tabPage2.Tag = "@OPTIONS";
			this.tabPage2.Text = "Options";
			this.tabPage2.UseVisualStyleBackColor = true;
			// 
			// chkEnableDrillThrough
			// 
			this.chkEnableDrillThrough.AutoSize = true;
			this.chkEnableDrillThrough.Location = new System.Drawing.Point(12, 104);
			this.chkEnableDrillThrough.Name = "chkEnableDrillThrough";
			this.chkEnableDrillThrough.Size = new System.Drawing.Size(122, 17);
			this.chkEnableDrillThrough.TabIndex = 5;
			this.chkEnableDrillThrough.Tag = "";
			this.chkEnableDrillThrough.Text = "Enable Drill Through";
			this.chkEnableDrillThrough.UseVisualStyleBackColor = true;
			this.chkEnableDrillThrough.Visible = false;
			this.chkEnableDrillThrough.CheckedChanged += new System.EventHandler(this.chkEnableDrillThrough_CheckedChanged);
			// 
			// chkAllowExpandCollapse
			// 
			this.chkAllowExpandCollapse.AutoSize = true;
			this.chkAllowExpandCollapse.Location = new System.Drawing.Point(12, 127);
			this.chkAllowExpandCollapse.Name = "chkAllowExpandCollapse";
			this.chkAllowExpandCollapse.Size = new System.Drawing.Size(141, 17);
			this.chkAllowExpandCollapse.TabIndex = 4;
			this.chkAllowExpandCollapse.Tag = "@EXPAND_CL_ALLW";
			this.chkAllowExpandCollapse.Text = "Allow Expand / Collapse";
			this.chkAllowExpandCollapse.UseVisualStyleBackColor = true;
			this.chkAllowExpandCollapse.Visible = false;
			this.chkAllowExpandCollapse.CheckedChanged += new System.EventHandler(this.chkAllowExpandCollapse_CheckedChanged);
			// 
			// chkPublishFooters
			// 
			this.chkPublishFooters.AutoSize = true;
			this.chkPublishFooters.Location = new System.Drawing.Point(12, 81);
			this.chkPublishFooters.Name = "chkPublishFooters";
			this.chkPublishFooters.Size = new System.Drawing.Size(98, 17);
			this.chkPublishFooters.TabIndex = 3;
			this.chkPublishFooters.Tag = "@PUBLISH_FOOTER";
			this.chkPublishFooters.Text = "Publish Footers";
			this.chkPublishFooters.UseVisualStyleBackColor = true;
			this.chkPublishFooters.CheckedChanged += new System.EventHandler(this.chkPublishFooters_CheckedChanged);
			// 
			// chkPublishHeaders
			// 
			this.chkPublishHeaders.AutoSize = true;
			this.chkPublishHeaders.Location = new System.Drawing.Point(12, 58);
			this.chkPublishHeaders.Name = "chkPublishHeaders";
			this.chkPublishHeaders.Size = new System.Drawing.Size(103, 17);
			this.chkPublishHeaders.TabIndex = 2;
			this.chkPublishHeaders.Tag = "@PUBLISH_HEADER";
			this.chkPublishHeaders.Text = "Publish Headers";
			this.chkPublishHeaders.UseVisualStyleBackColor = true;
			this.chkPublishHeaders.CheckedChanged += new System.EventHandler(this.chkPublishHeaders_CheckedChanged);
			// 
			// chkShowColumnHeaders
			// 
			this.chkShowColumnHeaders.AutoSize = true;
			this.chkShowColumnHeaders.Location = new System.Drawing.Point(12, 35);
			this.chkShowColumnHeaders.Name = "chkShowColumnHeaders";
			this.chkShowColumnHeaders.Size = new System.Drawing.Size(134, 17);
			this.chkShowColumnHeaders.TabIndex = 1;
			this.chkShowColumnHeaders.Tag = "@SHOW% +@COLUMN_HEADERS";
			this.chkShowColumnHeaders.Text = "Show Column Headers";
			this.chkShowColumnHeaders.UseVisualStyleBackColor = true;
			this.chkShowColumnHeaders.CheckedChanged += new System.EventHandler(this.chkShowColumnHeaders_CheckedChanged);
			// 
			// chkShowRowHeaders
			// 
			this.chkShowRowHeaders.AutoSize = true;
			this.chkShowRowHeaders.Location = new System.Drawing.Point(12, 12);
			this.chkShowRowHeaders.Name = "chkShowRowHeaders";
			this.chkShowRowHeaders.Size = new System.Drawing.Size(121, 17);
			this.chkShowRowHeaders.TabIndex = 0;
			this.chkShowRowHeaders.Tag = "@SHOW% +@ROW_HEADERS";
			this.chkShowRowHeaders.Text = "Show Row Headers";
			this.chkShowRowHeaders.UseVisualStyleBackColor = true;
			this.chkShowRowHeaders.CheckedChanged += new System.EventHandler(this.chkShowRowHeaders_CheckedChanged);
			// 
			// tabPage3
			// 
			this.tabPage3.Controls.Add(this.gbColumnPaging);
			this.tabPage3.Controls.Add(this.gbRowPaging);
			this.tabPage3.Location = new System.Drawing.Point(4, 22);
			this.tabPage3.Name = "tabPage3";
			this.tabPage3.Padding = new System.Windows.Forms.Padding(3);
			this.tabPage3.Size = new System.Drawing.Size(287, 236);
			this.tabPage3.TabIndex = 2;
			this.tabPage3.Tag = "@PAGING_OUTPUT";
			this.tabPage3.Text = "Paging";
			this.tabPage3.UseVisualStyleBackColor = true;
			// 
			// gbColumnPaging
			// 
			this.gbColumnPaging.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.gbColumnPaging.Controls.Add(this.udColumnsTillBreak);
			this.gbColumnPaging.Location = new System.Drawing.Point(6, 70);
			this.gbColumnPaging.Name = "gbColumnPaging";
			this.gbColumnPaging.Size = new System.Drawing.Size(275, 56);
			this.gbColumnPaging.TabIndex = 2;
			this.gbColumnPaging.TabStop = false;
			this.gbColumnPaging.Tag = "@PAGEBREAK_COLS";
			this.gbColumnPaging.Text = "Columns Until A Page Break";
			// 
			// udColumnsTillBreak
			// 
			this.udColumnsTillBreak.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.udColumnsTillBreak.Location = new System.Drawing.Point(8, 24);
			this.udColumnsTillBreak.Maximum = new decimal(new int[] {
			256,
			0,
			0,
			0});
			this.udColumnsTillBreak.Minimum = new decimal(new int[] {
			5,
			0,
			0,
			0});
			this.udColumnsTillBreak.Name = "udColumnsTillBreak";
			this.udColumnsTillBreak.Size = new System.Drawing.Size(259, 20);
			this.udColumnsTillBreak.TabIndex = 0;
			this.udColumnsTillBreak.Value = new decimal(new int[] {
			5,
			0,
			0,
			0});
			this.udColumnsTillBreak.ValueChanged += new System.EventHandler(this.udColumnsTillBreak_ValueChanged);
			// 
			// gbRowPaging
			// 
			this.gbRowPaging.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.gbRowPaging.Controls.Add(this.udRowsTillBreak);
			this.gbRowPaging.Location = new System.Drawing.Point(6, 6);
			this.gbRowPaging.Name = "gbRowPaging";
			this.gbRowPaging.Size = new System.Drawing.Size(275, 56);
			this.gbRowPaging.TabIndex = 1;
			this.gbRowPaging.TabStop = false;
			this.gbRowPaging.Tag = "@PAGEBREAK_ROWS";
			this.gbRowPaging.Text = "Rows Until A Page Break";
			// 
			// udRowsTillBreak
			// 
			this.udRowsTillBreak.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.udRowsTillBreak.Location = new System.Drawing.Point(8, 24);
			this.udRowsTillBreak.Maximum = new decimal(new int[] {
			10000,
			0,
			0,
			0});
			this.udRowsTillBreak.Minimum = new decimal(new int[] {
			10,
			0,
			0,
			0});
			this.udRowsTillBreak.Name = "udRowsTillBreak";
			this.udRowsTillBreak.Size = new System.Drawing.Size(259, 20);
			this.udRowsTillBreak.TabIndex = 0;
			this.udRowsTillBreak.Value = new decimal(new int[] {
			10,
			0,
			0,
			0});
			this.udRowsTillBreak.ValueChanged += new System.EventHandler(this.udRowsTillBreak_ValueChanged);
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdOK.Location = new System.Drawing.Point(313, 12);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(109, 27);
			this.cmdOK.TabIndex = 1;
			this.cmdOK.Tag = "@OK&";
			this.cmdOK.Text = "OK";
			this.cmdOK.UseVisualStyleBackColor = true;
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdCancel.Location = new System.Drawing.Point(313, 45);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(109, 27);
			this.cmdCancel.TabIndex = 2;
			this.cmdCancel.Tag = "@CANCEL&";
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.UseVisualStyleBackColor = true;
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// frmPublishOptions
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(426, 286);
			this.Controls.Add(this.tcStatic);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdOK);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MinimumSize = new System.Drawing.Size(373, 224);
			this.Name = "frmPublishOptions";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Tag = "@PUBLISH_OPTS";
			this.Text = "Publish Options";
			this.tcStatic.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.tabPage1.PerformLayout();
			this.tabPage2.ResumeLayout(false);
			this.tabPage2.PerformLayout();
			this.tabPage3.ResumeLayout(false);
			this.gbColumnPaging.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.udColumnsTillBreak)).EndInit();
			this.gbRowPaging.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.udRowsTillBreak)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.TabControl tcStatic;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.TreeView tvSelection;
		private System.Windows.Forms.CheckBox chkPublishEveryThing;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.CheckBox chkAllowExpandCollapse;
		private System.Windows.Forms.CheckBox chkPublishFooters;
		private System.Windows.Forms.CheckBox chkPublishHeaders;
		private System.Windows.Forms.CheckBox chkShowColumnHeaders;
		private System.Windows.Forms.CheckBox chkShowRowHeaders;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.TabPage tabPage3;
		private System.Windows.Forms.CheckBox chkPublishEveryNamedRange;
		private System.Windows.Forms.GroupBox gbColumnPaging;
		private System.Windows.Forms.NumericUpDown udColumnsTillBreak;
		private System.Windows.Forms.GroupBox gbRowPaging;
		private System.Windows.Forms.NumericUpDown udRowsTillBreak;
		private System.Windows.Forms.CheckBox chkEnableDrillThrough;
	}
}
