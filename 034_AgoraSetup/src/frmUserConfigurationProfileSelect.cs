/*
 * Dialog for picking one user profile from a two-column list of code and description. Built with a
 * UserConfiguration, it fills the list itself and accepts a double-click as OK. Built with a
 * UserImport, it only translates the column headers, so the caller must fill it through the public
 * populateProfileList overload. OK stores the chosen row in the CODE and DESC properties and sets
 * DialogResult.OK.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Engine;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmUserConfigurationProfileSelect.
	/// </summary>
	public class frmUserConfigurationProfileSelect : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ListView lvProfileList;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;
		
		/// <summary>
		/// Stay empty until OK succeeds or a caller assigns them through CODE or DESC.
		/// </summary>
		private string code = "";
		private string desc = "";

		private System.Windows.Forms.ColumnHeader colProfileCode;
		private System.Windows.Forms.ColumnHeader colProfileDesc;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Left null by the UserImport constructor; only setConfigurationObject sets it afterwards,
		/// and only the private populateProfileList reads it.
		/// </summary>
		private UserConfiguration oConfiguration;

		/// <summary>
		/// Constructor
		/// </summary>
		public frmUserConfigurationProfileSelect(UserConfiguration oConfig)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			oConfiguration = oConfig;
			colProfileCode.Text = oConfiguration.oCulture.TransMesPlus("@USER_PROFILE");
			colProfileDesc.Text = oConfiguration.oCulture.TransMesPlus("@DESCRIPTION");

			this.lvProfileList.DoubleClick += new System.EventHandler(this.lvProfileList_DoubleClick);

			populateProfileList();
		}

		public frmUserConfigurationProfileSelect(UserImport oImport)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			colProfileCode.Text = oImport.oCulture.TransMesPlus("@USER_PROFILE");
			colProfileDesc.Text = oImport.oCulture.TransMesPlus("@DESCRIPTION");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Code property
		/// </summary>
		public string CODE
		{
			get
			{
				return this.code;
			}
			set
			{
				this.code = value;
				// Setting CODE also selects the matching row, so the list must be populated before
				// the value is assigned or nothing gets selected.
				this.setSelectedProfile(value);
			}
		}

		/// <summary>
		/// Desc property
		/// </summary>
		public string DESC
		{
			get
			{
				return this.desc;
			}
			set
			{
				this.desc = value;
			}
		}

		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lvProfileList = new System.Windows.Forms.ListView();
			this.colProfileCode = new System.Windows.Forms.ColumnHeader();
			this.colProfileDesc = new System.Windows.Forms.ColumnHeader();
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lvProfileList
			// 
			this.lvProfileList.Anchor = (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.lvProfileList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							 this.colProfileCode,
																							 this.colProfileDesc});
			this.lvProfileList.FullRowSelect = true;
			this.lvProfileList.HideSelection = false;
			this.lvProfileList.Location = new System.Drawing.Point(0, 0);
			this.lvProfileList.MultiSelect = false;
			this.lvProfileList.Name = "lvProfileList";
			this.lvProfileList.Size = new System.Drawing.Size(410, 264);
			this.lvProfileList.TabIndex = 0;
			this.lvProfileList.UseCompatibleStateImageBehavior = false;
			this.lvProfileList.View = System.Windows.Forms.View.Details;
			// 
			// colProfileCode
			// 
			this.colProfileCode.Text = "colProfileCode";
			this.colProfileCode.Width = 93;
			// 
			// colProfileDesc
			// 
			this.colProfileDesc.Text = "colProfileDesc";
			this.colProfileDesc.Width = 130;
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdOK.Location = new System.Drawing.Point(242, 269);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(75, 21);
			this.cmdOK.TabIndex = 1;
			this.cmdOK.Tag = "@OK";
			this.cmdOK.Text = "cmdOK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(323, 269);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 21);
			this.cmdCancel.TabIndex = 2;
			this.cmdCancel.Tag = "@CANCEL";
			this.cmdCancel.Text = "cmdCancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// frmUserConfigurationProfileSelect
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 11);
			this.ClientSize = new System.Drawing.Size(410, 293);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.lvProfileList);
			this.MinimumSize = new System.Drawing.Size(418, 277);
			this.Name = "frmUserConfigurationProfileSelect";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@USER_PROFILES";
			this.Text = "frmUserConfigurationProfileSelect";
			this.ResumeLayout(false);
		}
		#endregion

		public void setConfigurationObject(UserConfiguration config)
		{
			oConfiguration = config;
		}

		/// <summary>
		/// Compares against each item's Text, which holds the profile code; with no match the
		/// existing selection is left as it is.
		/// </summary>
		public void setSelectedProfile(string code)
		{
			for (int i=0;i<lvProfileList.Items.Count;i++)
			{
				if (lvProfileList.Items[i].Text == code)
				{
					lvProfileList.Items[i].Selected = true;
				}
			}
		}

		private void populateProfileList()
		{
			csDtoUserProfileItem[] profiles = oConfiguration.getUserProfileList();

			lvProfileList.Items.Clear();

			// BeginUpdate and EndUpdate suppress repainting while the rows are added.
			lvProfileList.BeginUpdate();

			for (int i=0; i<profiles.Length; i++)
			{
				ListViewItem lvi = new ListViewItem(profiles[i].Code);
				lvi.SubItems.Add(profiles[i].Description);
				lvProfileList.Items.Add(lvi);
			}

			lvProfileList.EndUpdate();
		}

		/// <summary>
		/// Clears first, so each call replaces the list rather than appending to it; unlike the
		/// private overload it adds rows without BeginUpdate/EndUpdate.
		/// </summary>
		public void populateProfileList(csDtoUserProfileItem[] profiles)
		{
			lvProfileList.Items.Clear();

			for (int i=0; i<profiles.Length; i++)
			{
				ListViewItem lvi = new ListViewItem(profiles[i].Code);
				lvi.SubItems.Add(profiles[i].Description);
				lvProfileList.Items.Add(lvi);
			}
		}

		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			// Does nothing unless exactly one row is selected, so the dialog stays open on an
			// empty selection.
			if (lvProfileList.SelectedItems.Count != 1) return;

			this.code = lvProfileList.SelectedItems[0].Text;
			// SubItems[1] is the description added by populateProfileList; index 0 holds the code
			// itself.
			this.desc = lvProfileList.SelectedItems[0].SubItems[1].Text;
			this.Hide();
            DialogResult = DialogResult.OK;
		}

		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			this.Hide();
		}

		/// <summary>
		/// Only wired by the UserConfiguration constructor, where a double-click behaves exactly
		/// like pressing OK.
		/// </summary>
		private void lvProfileList_DoubleClick(object sender, System.EventArgs e)
		{
			this.cmdOK_Click(sender,e);
		}
	}
}
