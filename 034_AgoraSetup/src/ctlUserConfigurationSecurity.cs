/*
 * A user control for editing which domain users and groups are allocated to one user's integrated
 * security settings. setData must supply the user before the control loads, because Load fills the
 * allocated list from that user; getData later writes the list back to the same object. On load it
 * subscribes to the configuration's domainListLoadComplete event and starts an asynchronous domain
 * list load. When the load completes, the domain list is filled on the UI thread and the loading
 * label is hidden. Picking a domain lists its members, either by browsing or through Find. The
 * arrow buttons then move "domain\member" entries into or out of the allocated list.
 */
#region "Imported Namespaces (VB: Imports, C#: using)"

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Security.Principal;

using System.DirectoryServices;

using Agora.CommonUI;
using Agora.Gateway;

#endregion

namespace Agora.Setup {
	public class ctlUserConfigurationSecurity : System.Windows.Forms.UserControl {
		
		#region "Windows Form Designer Generated Code"

		/// <summary>
		/// The configuration also supplies the culture used for translated captions and messages.
		/// Each handler wired here is removed again in Dispose. Double-clicking a domain member
		/// reuses the add handler, and double-clicking an allocated entry reuses the remove
		/// handler.
		/// </summary>
		public ctlUserConfigurationSecurity(Agora.Setup.UserConfiguration oConfiguration, bool IsRunningWithMONO, bool isNew) {
			InitializeComponent();
            
			this.oConfiguration = oConfiguration;
			oCulture = oConfiguration.oCulture;
			this.isNew = isNew;
			this.IsRunningWithMONO = IsRunningWithMONO;
			
			if (this.IsRunningWithMONO) {
				// MONO does not correctly drop the items horizontal bar
				// This is a workaround to drop the horizontal bar correctly into the right position
				MONODataList_PreProccess(lvAllocated);
				MONODataList_PreProccess(lvDomainList);
				MONODataList_PreProccess(lvDomainMembers);
			}

			Load += new System.EventHandler(this.ctlUserConfigurationSecurity_Load);
			optBrowse.Click += new System.EventHandler(this.optBrowse_Click);
			optSearch.Click += new System.EventHandler(this.optSearch_Click);
			lvDomainList.SelectedIndexChanged += new System.EventHandler(this.lvDomainList_SelectedIndexChanged);
			cmdUserFind.Click += new System.EventHandler(this.cmdUserFind_Click);
			cmdAdd.Click += new System.EventHandler(this.cmdAdd_Click);
			cmdRemove.Click += new System.EventHandler(this.cmdRemove_Click);
			cmdRemoveAll.Click += new System.EventHandler(this.cmdRemoveAll_Click);
			lvDomainMembers.DoubleClick += new System.EventHandler(this.cmdAdd_Click);
			lvAllocated.DoubleClick += new System.EventHandler(this.cmdRemove_Click);
			
			if (this.IsRunningWithMONO) {
				// Under Mono, message text is fixed English instead of a translation through
				// oCulture; the Load error handler follows the same rule.
				lblLoading.Text = "Now loading Domain Name";
			} else {
				lblLoading.Text = oCulture.TransMes("@NOW_LOAD%", "@WIN_DOMAIN_NAM");
			}

			// "Now Loading Domain Names"
			lblLoading.Visible = true;
			
			// Turns off the WinForms check that raises an exception when a control is touched from
			// a thread other than the one that created it.
			CheckForIllegalCrossThreadCalls = false;
			
			// Re-applies the anchors after InitializeComponent: the allocated list stretches on
			// all four sides, while the member list grows only vertically.
			lvAllocated.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			lvDomainMembers.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left);
			this.AutoScroll = true;
			this.Dock = DockStyle.Fill;
		}
		
		/// <summary>
		/// Also detaches domainListLoadComplete. Detaching a handler that the completion handler
		/// already removed has no effect on a C# event.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing) {
				Load -= new System.EventHandler(this.ctlUserConfigurationSecurity_Load);
				optBrowse.Click -= new System.EventHandler(this.optBrowse_Click);
				optSearch.Click -= new System.EventHandler(this.optSearch_Click);
				lvDomainList.SelectedIndexChanged -= new System.EventHandler(this.lvDomainList_SelectedIndexChanged);
				cmdUserFind.Click -= new System.EventHandler(this.cmdUserFind_Click);
				cmdAdd.Click -= new System.EventHandler(this.cmdAdd_Click);
				cmdRemove.Click -= new System.EventHandler(this.cmdRemove_Click);
				cmdRemoveAll.Click -= new System.EventHandler(this.cmdRemoveAll_Click);
				lvDomainMembers.DoubleClick -= new System.EventHandler(this.cmdAdd_Click);
				lvAllocated.DoubleClick -= new System.EventHandler(this.cmdRemove_Click);
				oConfiguration.domainListLoadComplete -= new UserConfigurationEventHandler(oConfiguration_domainListLoadComplete);
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		private System.ComponentModel.Container components;

		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.
		// Do not modify it using the code editor.
		private System.Windows.Forms.Button cmdUserFind;
		private System.Windows.Forms.ListView lvDomainMembers;
		private System.Windows.Forms.GroupBox gpMode;
		private System.Windows.Forms.RadioButton optSearch;
		private System.Windows.Forms.RadioButton optBrowse;
		private System.Windows.Forms.GroupBox gpFind;
		private System.Windows.Forms.GroupBox gpBrowse;
		private System.Windows.Forms.TextBox txtUserFind;
		private System.Windows.Forms.CheckBox chkUserNames;
		private System.Windows.Forms.CheckBox chkUserGroups;
		private System.Windows.Forms.ListView lvAllocated;
		private System.Windows.Forms.Button cmdAdd;
		private System.Windows.Forms.Button cmdRemove;
		private System.Windows.Forms.ListView lvDomainList;
		private System.Windows.Forms.ColumnHeader colDomains;
		private System.Windows.Forms.ColumnHeader colDomainItem;
		private System.Windows.Forms.ColumnHeader colAllocated;
		private System.Windows.Forms.Label lblLoading;
		private System.Windows.Forms.Button cmdRemoveAll;
		// Required by the Windows Form Designer
		// Do not delete or move it.
		
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent() {
			System.Windows.Forms.ListViewItem ListViewItem1;
			System.Windows.Forms.ListViewItem ListViewItem2;
			System.Windows.Forms.ListViewItem ListViewItem3;
			System.Windows.Forms.ListViewItem ListViewItem4;
			System.Windows.Forms.ListViewItem ListViewItem5;
			System.Windows.Forms.ListViewItem ListViewItem6;
			System.Windows.Forms.ListViewItem ListViewItem7;
			System.Windows.Forms.ListViewItem ListViewItem8;
			System.Windows.Forms.ListViewItem ListViewItem9;
			System.Windows.Forms.ListViewItem ListViewItem10;
			System.Windows.Forms.ListViewItem ListViewItem11;
			System.Windows.Forms.ListViewItem ListViewItem12;
			System.Windows.Forms.ListViewItem ListViewItem13;
			System.Windows.Forms.ListViewItem ListViewItem14;
			System.Windows.Forms.ListViewItem ListViewItem15;
			System.Windows.Forms.ListViewItem ListViewItem16;
			System.Windows.Forms.ListViewItem ListViewItem17;
			System.Windows.Forms.ListViewItem ListViewItem18;
			System.Windows.Forms.ListViewItem ListViewItem19;
			System.Windows.Forms.ListViewItem ListViewItem20;
			System.Windows.Forms.ListViewItem ListViewItem21;
			System.Windows.Forms.ListViewItem ListViewItem22;
			System.Windows.Forms.ListViewItem ListViewItem23;
			System.Windows.Forms.ListViewItem ListViewItem24;
			System.Windows.Forms.ListViewItem ListViewItem25;
			System.Windows.Forms.ListViewItem ListViewItem26;
			System.Windows.Forms.ListViewItem ListViewItem27;
			System.Windows.Forms.ListViewItem ListViewItem28;
			System.Windows.Forms.ListViewItem ListViewItem29;
			System.Windows.Forms.ListViewItem ListViewItem30;
			System.Windows.Forms.ListViewItem ListViewItem31;
			System.Windows.Forms.ListViewItem ListViewItem32;
			System.Windows.Forms.ListViewItem ListViewItem33;
			System.Windows.Forms.ListViewItem ListViewItem34;
			System.Windows.Forms.ListViewItem ListViewItem35;
			System.Windows.Forms.ListViewItem ListViewItem36;
			System.Windows.Forms.ListViewItem ListViewItem37;
			System.Windows.Forms.ListViewItem ListViewItem38;
			System.Windows.Forms.ListViewItem ListViewItem39;
			System.Windows.Forms.ListViewItem ListViewItem40;
			System.Windows.Forms.ListViewItem ListViewItem41;
			System.Windows.Forms.ListViewItem ListViewItem42;
			System.Windows.Forms.ListViewItem ListViewItem43;
			System.Windows.Forms.ListViewItem ListViewItem44;
			System.Windows.Forms.ListViewItem ListViewItem45;
			System.Windows.Forms.ListViewItem ListViewItem46;
			System.Windows.Forms.ListViewItem ListViewItem47;
			System.Windows.Forms.ListViewItem ListViewItem48;
			gpMode = new System.Windows.Forms.GroupBox();
			optBrowse = new System.Windows.Forms.RadioButton();
			optSearch = new System.Windows.Forms.RadioButton();
			gpFind = new System.Windows.Forms.GroupBox();
			cmdUserFind = new System.Windows.Forms.Button();
			txtUserFind = new System.Windows.Forms.TextBox();
			gpBrowse = new System.Windows.Forms.GroupBox();
			chkUserGroups = new System.Windows.Forms.CheckBox();
			chkUserNames = new System.Windows.Forms.CheckBox();
			lvDomainMembers = new System.Windows.Forms.ListView();
			colDomainItem = new System.Windows.Forms.ColumnHeader();
			lvAllocated = new System.Windows.Forms.ListView();
			colAllocated = new System.Windows.Forms.ColumnHeader();
			cmdAdd = new System.Windows.Forms.Button();
			cmdRemove = new System.Windows.Forms.Button();
			cmdRemoveAll = new System.Windows.Forms.Button();
			lvDomainList = new System.Windows.Forms.ListView();
			colDomains = new System.Windows.Forms.ColumnHeader();
			lblLoading = new System.Windows.Forms.Label();
			gpMode.SuspendLayout();
			gpFind.SuspendLayout();
			gpBrowse.SuspendLayout();
			this.SuspendLayout();
			//
			//gpMode
			//
			gpMode.Controls.Add(optBrowse);
			gpMode.Controls.Add(optSearch);
			gpMode.Location = new System.Drawing.Point(8, 8);
			gpMode.Name = "gpMode";
			gpMode.Size = new System.Drawing.Size(224, 72);
			gpMode.TabIndex = 0;
			gpMode.TabStop = false;
			gpMode.Tag = "@MODE";
			gpMode.Text = "Mode";
			//
			//optBrowse
			//
			optBrowse.Anchor = (((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
			optBrowse.Location = new System.Drawing.Point(24, 48);
			optBrowse.Name = "optBrowse";
			optBrowse.Size = new System.Drawing.Size(192, 16);
			optBrowse.TabIndex = 1;
			optBrowse.Tag = "@BROWSE";
			optBrowse.Text = "Browse";
			//
			//optSearch
			//
			optSearch.Anchor = (((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
			optSearch.Location = new System.Drawing.Point(24, 24);
			optSearch.Name = "optSearch";
			optSearch.Size = new System.Drawing.Size(192, 16);
			optSearch.TabIndex = 0;
			optSearch.Tag = "@SEARCH";
			optSearch.Text = "Search";
			//
			//gpFind
			//
			gpFind.Controls.Add(cmdUserFind);
			gpFind.Controls.Add(txtUserFind);
			gpFind.Location = new System.Drawing.Point(8, 88);
			gpFind.Name = "gpFind";
			gpFind.Size = new System.Drawing.Size(216, 80);
			gpFind.TabIndex = 1;
			gpFind.TabStop = false;
			gpFind.Text = "RENVEREX";
			//
			//cmdUserFind
			//
			cmdUserFind.Anchor = ((System.Windows.Forms.AnchorStyles) ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			cmdUserFind.Location = new System.Drawing.Point(152, 48);
			cmdUserFind.Name = "cmdUserFind";
			cmdUserFind.Size = new System.Drawing.Size(56, 24);
			cmdUserFind.TabIndex = 1;
			cmdUserFind.Tag = "@FIND&";
			cmdUserFind.Text = "Find";
			//
			//txtUserFind
			//
			txtUserFind.Anchor = (((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
			txtUserFind.Location = new System.Drawing.Point(8, 24);
			txtUserFind.Name = "txtUserFind";
			txtUserFind.Size = new System.Drawing.Size(200, 18);
			txtUserFind.TabIndex = 0;
			//
			//gpBrowse
			//
			gpBrowse.Controls.Add(chkUserGroups);
			gpBrowse.Controls.Add(chkUserNames);
			gpBrowse.Location = new System.Drawing.Point(40, 88);
			gpBrowse.Name = "gpBrowse";
			gpBrowse.Size = new System.Drawing.Size(224, 80);
			gpBrowse.TabIndex = 2;
			gpBrowse.TabStop = false;
			gpBrowse.Text = "RENVEREX";
			//
			//chkUserGroups
			//
			chkUserGroups.Anchor = (((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
			chkUserGroups.Location = new System.Drawing.Point(24, 56);
			chkUserGroups.Name = "chkUserGroups";
			chkUserGroups.Size = new System.Drawing.Size(192, 16);
			chkUserGroups.TabIndex = 1;
			chkUserGroups.Tag = "@USER_GROUPS";
			chkUserGroups.Text = "User groups";
			//
			//chkUserNames
			//
			chkUserNames.Anchor = (((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
			chkUserNames.Location = new System.Drawing.Point(24, 24);
			chkUserNames.Name = "chkUserNames";
			chkUserNames.Size = new System.Drawing.Size(192, 16);
			chkUserNames.TabIndex = 0;
			chkUserNames.Tag = "@USER_NAMES";
			chkUserNames.Text = "User names";
			//
			//lvDomainMembers
			//
			lvDomainMembers.Anchor = (((System.Windows.Forms.AnchorStyles) (((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)))));
			lvDomainMembers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colDomainItem });
			lvDomainMembers.HideSelection = false;
			ListViewItem1 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem2 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem3 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem4 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem5 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem6 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem7 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem8 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem9 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem10 = new System.Windows.Forms.ListViewItem("");
			lvDomainMembers.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
				ListViewItem1,
				ListViewItem2,
				ListViewItem3,
				ListViewItem4,
				ListViewItem5,
				ListViewItem6,
				ListViewItem7,
				ListViewItem8,
				ListViewItem9,
				ListViewItem10
			});
			lvDomainMembers.Location = new System.Drawing.Point(8, 280);
			lvDomainMembers.Name = "lvDomainMembers";
			lvDomainMembers.Size = new System.Drawing.Size(184, 124);
			lvDomainMembers.TabIndex = 3;
			lvDomainMembers.UseCompatibleStateImageBehavior = false;
			lvDomainMembers.View = System.Windows.Forms.View.Details;
			//
			//colDomainItem
			//
			colDomainItem.Text = "Users";
			colDomainItem.Width = 177;
			//
			//lvAllocated
			//
			lvAllocated.Anchor = (((System.Windows.Forms.AnchorStyles) (((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))))));
			lvAllocated.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colAllocated });
			lvAllocated.HideSelection = false;
			ListViewItem11 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem12 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem13 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem14 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem15 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem16 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem17 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem18 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem19 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem20 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem21 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem22 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem23 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem24 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem25 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem26 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem27 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem28 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem29 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem30 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem31 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem32 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem33 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem34 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem35 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem36 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem37 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem38 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem39 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem40 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem41 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem42 = new System.Windows.Forms.ListViewItem("");
			lvAllocated.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
				ListViewItem11,
				ListViewItem12,
				ListViewItem13,
				ListViewItem14,
				ListViewItem15,
				ListViewItem16,
				ListViewItem17,
				ListViewItem18,
				ListViewItem19,
				ListViewItem20,
				ListViewItem21,
				ListViewItem22,
				ListViewItem23,
				ListViewItem24,
				ListViewItem25,
				ListViewItem26,
				ListViewItem27,
				ListViewItem28,
				ListViewItem29,
				ListViewItem30,
				ListViewItem31,
				ListViewItem32,
				ListViewItem33,
				ListViewItem34,
				ListViewItem35,
				ListViewItem36,
				ListViewItem37,
				ListViewItem38,
				ListViewItem39,
				ListViewItem40,
				ListViewItem41,
				ListViewItem42
			});
			lvAllocated.Location = new System.Drawing.Point(240, 8);
			lvAllocated.Name = "lvAllocated";
			lvAllocated.Size = new System.Drawing.Size(205, 396);
			lvAllocated.TabIndex = 4;
			lvAllocated.UseCompatibleStateImageBehavior = false;
			lvAllocated.View = System.Windows.Forms.View.Details;
			//
			//colAllocated
			//
			colAllocated.Text = "Allocated";
			colAllocated.Width = 144;
			//
			//cmdAdd
			//
			cmdAdd.Location = new System.Drawing.Point(200, 288);
			cmdAdd.Name = "cmdAdd";
			cmdAdd.Size = new System.Drawing.Size(32, 24);
			cmdAdd.TabIndex = 5;
			cmdAdd.Text = ">";
			//
			//cmdRemove
			//
			cmdRemove.Location = new System.Drawing.Point(200, 320);
			cmdRemove.Name = "cmdRemove";
			cmdRemove.Size = new System.Drawing.Size(32, 24);
			cmdRemove.TabIndex = 6;
			cmdRemove.Text = "<";
			//
			//cmdRemoveAll
			//
			cmdRemoveAll.Location = new System.Drawing.Point(200, 352);
			cmdRemoveAll.Name = "cmdRemoveAll";
			cmdRemoveAll.Size = new System.Drawing.Size(32, 24);
			cmdRemoveAll.TabIndex = 7;
			cmdRemoveAll.Text = "<<";
			//
			//lvDomainList
			//
			lvDomainList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colDomains });
			lvDomainList.HideSelection = false;
			ListViewItem43 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem44 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem45 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem46 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem47 = new System.Windows.Forms.ListViewItem("Sample");
			ListViewItem48 = new System.Windows.Forms.ListViewItem("Sample");
			lvDomainList.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
				ListViewItem43,
				ListViewItem44,
				ListViewItem45,
				ListViewItem46,
				ListViewItem47,
				ListViewItem48
			});
			lvDomainList.Location = new System.Drawing.Point(8, 176);
			lvDomainList.Name = "lvDomainList";
			lvDomainList.Size = new System.Drawing.Size(184, 96);
			lvDomainList.TabIndex = 8;
			lvDomainList.UseCompatibleStateImageBehavior = false;
			lvDomainList.View = System.Windows.Forms.View.Details;
			//
			//colDomains
			//
			colDomains.Text = "Domain";
			colDomains.Width = 177;
			//
			//lblLoading
			//
			lblLoading.Anchor = System.Windows.Forms.AnchorStyles.None;
			lblLoading.AutoSize = true;
			lblLoading.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
			lblLoading.Location = new System.Drawing.Point(54, 230);
			lblLoading.Name = "lblLoading";
			lblLoading.Size = new System.Drawing.Size(89, 20);
			lblLoading.TabIndex = 9;
			lblLoading.Text = "LOADING";
			lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			//ctlUserConfigurationSecurity
			//
			this.Controls.Add(lblLoading);
			this.Controls.Add(lvDomainList);
			this.Controls.Add(cmdRemoveAll);
			this.Controls.Add(cmdRemove);
			this.Controls.Add(cmdAdd);
			this.Controls.Add(lvAllocated);
			this.Controls.Add(lvDomainMembers);
			this.Controls.Add(gpBrowse);
			this.Controls.Add(gpFind);
			this.Controls.Add(gpMode);
			this.Name = "ctlUserConfigurationSecurity";
			this.Size = new System.Drawing.Size(453, 412);
			gpMode.ResumeLayout(false);
			gpFind.ResumeLayout(false);
			gpFind.PerformLayout();
			gpBrowse.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		#region "Declarations"

		UserConfiguration oConfiguration;
		Agora.Gateway.csCulture oCulture;
		/// <summary>
		/// Set by setData and read by Load, so setData must run before the control is shown.
		/// </summary>
		Agora.Engine.csDtoUserAdminItem userDetails;

		bool isNew;

		private bool IsRunningWithMONO;
		#endregion

		#region "Delegates"

		/// <summary>
		/// The signatures used to post the completion work to the UI thread with BeginInvoke.
		/// </summary>
		private delegate void DomainListDelegate(ref string err);
		private delegate void LableLoadingInvisibleDelegate(bool flg);

		#endregion

		#region "Procedures"

		/// <summary>
		/// Search mode is the default, and the find group is moved to the mode group's left edge so
		/// that it takes the slot shared with the browse group.
		/// </summary>
		private void ctlUserConfigurationSecurity_Load(System.Object sender, System.EventArgs e) {
			string Err = "";
			try {
				// INITIAL SCREEN PREPARATION
				optSearch.Checked = true;
				gpFind.Left = gpMode.Left;
				gpBrowse.Visible = false;
				gpFind.Visible = true;

				// load after screen has been rendered
				// the actual load is done is a 2nd thread
				oConfiguration.domainListLoadComplete += oConfiguration_domainListLoadComplete;
				oConfiguration.loadDomainListAsync();

				// The populate methods return their error text through ref instead of throwing; a
				// non-empty string is rethrown here so that it reaches the message box below.
				populateAllocatedUsers(ref Err);
				if (Err!= ("")) {
					throw new Exception(Err);
				}
                // Removes the designer's "Sample" rows so that the member list starts empty until
                // a domain is browsed or searched.
                lvDomainMembers.Items.Clear();
			} catch(Exception ex ) {
				if (IsRunningWithMONO) {
					MessageBox.Show(ex.Message, "Error");
				} else {
					MessageBox.Show(ex.Message, oCulture.TransMesPlus("@ERROR"));
				}
			}
		}
		
		/// <summary>
		/// Guarantees that IntegratedSecurity is non-null, which both getData and
		/// populateAllocatedUsers dereference.
		/// </summary>
		public void setData(Agora.Engine.csDtoUserAdminItem user) {
			userDetails = user;

			if (userDetails.IntegratedSecurity == null) {
				userDetails.IntegratedSecurity = new Agora.Engine.csDtoUserAdminIntegratedSecurity();
			}
		}
		
		public Agora.Engine.csDtoUserAdminIntegratedSecurity getData() {
			// The array is sized to the allocated count, so index i matches the i-th list row and
			// the stored order follows the list order.
			userDetails.IntegratedSecurity.Item = new Agora.Engine.csDtoUserAdminIntegratedSecurityItem[lvAllocated.Items.Count];
			for (int i = 0; i < userDetails.IntegratedSecurity.Item.Length; i++) {
				userDetails.IntegratedSecurity.Item[i].Code = lvAllocated.Items[i].Text;
			}
			return userDetails.IntegratedSecurity;
		}
		
		/// <summary>
		/// A null Item array leaves the list empty. BeginUpdate/EndUpdate suppress a redraw for
		/// each added row.
		/// </summary>
		private void populateAllocatedUsers(ref string err) {
			err = "";
			try {
				lvAllocated.Items.Clear();
				if (userDetails.IntegratedSecurity.Item != null) {
					lvAllocated.BeginUpdate();
					for (int i = 0; i < userDetails.IntegratedSecurity.Item.Length; i++) {
						System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem(userDetails.IntegratedSecurity.Item[i].Code);
						lvAllocated.Items.Add(item);
					}
					lvAllocated.EndUpdate();
				}
			} catch (Exception ex) {
				err = ex.Message;
			}
		}
		
		/// <summary>
		/// Browse overload: isUsers and isGroups come from the check boxes. On any error the list
		/// stays cleared and err carries the message.
		/// </summary>
		private void populateDomainMembers(string domain, bool isUsers, bool isGroups, ref string err) {
			try {
				lvDomainMembers.Items.Clear();
				string[] members = oConfiguration.loadDomainItemList(domain, isUsers, isGroups, ref err);
				if (err!= "") {
					throw new Exception(err);
				}
				
				lvDomainMembers.BeginUpdate();
				for (int i = 0; i < members.Length; i++) {
					System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem(members[i]);
					lvDomainMembers.Items.Add(item);
				}
				lvDomainMembers.EndUpdate();
				
			} catch (Exception ex) {
				err = ex.Message;
			}
		}

		/// <summary>
		/// Search overload: the same flow as the browse overload, but the member names come from
		/// searchDomain with the typed text.
		/// </summary>
		private void populateDomainMembers(string domain, string searchItem, ref string err)
		{
			try
			{
				lvDomainMembers.Items.Clear();
				string[] members = oConfiguration.searchDomain(domain, searchItem, ref err);
				if (err != "")
				{
					throw new Exception(err);
				}

				lvDomainMembers.BeginUpdate();
				for (int i = 0; i < members.Length; i++)
				{
					System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem(members[i]);
					lvDomainMembers.Items.Add(item);
				}
				lvDomainMembers.EndUpdate();

			}
			catch (Exception ex)
			{
				err = ex.Message;
			}
		}
		
		
		/// <summary>
		/// Both groups share gpMode's Left, so toggling visibility swaps which group fills that
		/// slot.
		/// </summary>
		private void optBrowse_Click(object sender, System.EventArgs e) {
			gpBrowse.Left = gpMode.Left;
			gpBrowse.Visible = true;
			gpFind.Visible = false;
		}

		private void optSearch_Click(object sender, System.EventArgs e)
		{
			gpFind.Left = gpMode.Left;
			gpBrowse.Visible = false;
			gpFind.Visible = true;
		}
		
		/// <summary>
		/// Both group captions show the chosen domain. Only browse mode loads members right away;
		/// search mode waits for Find. The check boxes are read only here, so their state at
		/// selection time decides what is listed.
		/// </summary>
		private void lvDomainList_SelectedIndexChanged(object sender, System.EventArgs e) {
			string err = "";
			try {
				if (lvDomainList.SelectedIndices.Count > 0) {
					gpBrowse.Text = lvDomainList.Items[lvDomainList.SelectedIndices[0]].Text;
					gpFind.Text = lvDomainList.Items[lvDomainList.SelectedIndices[0]].Text;
					if (optBrowse.Checked) {
						populateDomainMembers(lvDomainList.Items[lvDomainList.SelectedIndices[0]].Text, chkUserNames.Checked, chkUserGroups.Checked, ref err);
						if (err!= "") {
							throw new Exception(err);
						}
					}
				}
			} catch (Exception ex) {
				MessageBox.Show(ex.Message, "Domain List Error");
			}
		}
		
		private void cmdUserFind_Click(object sender, System.EventArgs e) {
			string err = "";
			try {
				// Find needs both a selected domain and non-empty text; otherwise a translated
				// message explains what is missing.
				if (lvDomainList.SelectedIndices.Count > 0) {
					if (txtUserFind.Text!= "") {
						populateDomainMembers(lvDomainList.Items[lvDomainList.SelectedIndices[0]].Text, txtUserFind.Text, ref err);
						if (err!= "") {
							throw new Exception(err);
						}
					} else {
						throw new Exception(oCulture.TransMesPlus("@ENTER_A_VALUE"));	// "You must enter a value to search")
					}
				} else {
					throw new Exception(oCulture.TransMes("@REQUIRED%", "@WIN_DOMAIN_NAM", "", "", "", ""));
				}
			} catch (Exception ex) {
				MessageBox.Show(ex.Message, oCulture.TransMesPlus("@ERROR"));
			}
		}
		
		/// <summary>
		/// Only the first selected member is taken. Example: domain "SALES" with member "Printers"
		/// adds the entry "SALES\Printers".
		/// </summary>
		private void cmdAdd_Click(object sender, System.EventArgs e) {
			try {
				if (lvDomainList.SelectedIndices.Count == 0) {
					throw new Exception(oCulture.TransMes("@REQUIRED%", "@WIN_DOMAIN_NAM", "", "", "", ""));
				}
				if (lvDomainMembers.SelectedIndices.Count == 0) {
					throw new Exception(oCulture.TransMesPlus("@ITEM_NONE"));
				}
				string displayName = lvDomainList.SelectedItems[0].Text + @"\" + lvDomainMembers.SelectedItems[0].Text;
				lvAllocated.Items.Add(new System.Windows.Forms.ListViewItem(displayName));

			} catch (Exception ex) {
				MessageBox.Show(ex.Message, oCulture.TransMesPlus("@ERROR"));
			}
		}
		
		/// <summary>
		/// Removes only the first selected allocated entry.
		/// </summary>
		private void cmdRemove_Click(object sender, System.EventArgs e) {
			try {
				if (lvAllocated.SelectedIndices.Count == 0) {
					throw new Exception(oCulture.TransMesPlus("@ITEM_NONE"));
				}
				lvAllocated.SelectedItems[0].Remove();

			} catch (Exception ex) {
				MessageBox.Show(ex.Message, oCulture.TransMesPlus("@ERROR"));
			}
		}
		
		private void cmdRemoveAll_Click(object sender, System.EventArgs e) {
			lvAllocated.Items.Clear();
		}
		
		/// <summary>
		/// Selecting the top item raises SelectedIndexChanged. That sets the group captions and, in
		/// browse mode, loads the first domain's members.
		/// </summary>
		private void populateDomainList(ref string err) {
			try {
				lvDomainList.Items.Clear();
				string[] domains = oConfiguration.getDomainList(ref err);
				if (err!= "") {
					throw new Exception(err);
				}

				lvDomainList.BeginUpdate();
                for (int i = 0; i < domains.Length; i++)
                {
					System.Windows.Forms.ListViewItem item = new System.Windows.Forms.ListViewItem(domains[i]);
					lvDomainList.Items.Add(item);
				}
				lvDomainList.EndUpdate();

				if (lvDomainList.Items.Count > 0) {
					lvDomainList.TopItem.Selected = true;
				}

			} catch (Exception ex) {
				err = ex.Message;
			}
		}
		
		/// <summary>
		/// Shows the error itself, because when this runs through BeginInvoke no caller can read
		/// the ref string back.
		/// </summary>
		private void populateDomainListAndReport(ref string err) {
			populateDomainList(ref err);
			if (err != "") {
				MessageBox.Show(err, oCulture.TransMesPlus("@ERROR"));
			}
		}
		
		private void lblLoadingInvisible_TreadSafe(bool visible) {
			lblLoading.Visible = visible;
		}
		
		/// <summary>
		/// Unsubscribes first, so a later completion cannot fill the list again.
		/// </summary>
		private void oConfiguration_domainListLoadComplete(object sender) {
			
			string Err = "";
			oConfiguration.domainListLoadComplete -= oConfiguration_domainListLoadComplete;

			// Off the UI thread, both updates are posted to the UI thread. Err is boxed into the
			// argument array, so any error is reported inside populateDomainListAndReport rather
			// than here.
			if ((InvokeRequired)) {
				ctlUserConfigurationSecurity.DomainListDelegate domainListDelegate = new DomainListDelegate(populateDomainListAndReport);
				lvDomainList.BeginInvoke(domainListDelegate, new Object[] { Err});
				
				LableLoadingInvisibleDelegate tmpLabelDelegate = lblLoadingInvisible_TreadSafe;
				lblLoading.BeginInvoke(tmpLabelDelegate, new Object[] { false});
			} else {
				populateDomainListAndReport(ref Err);
				
				lblLoadingInvisible_TreadSafe(false);
			}
			
		}

		/// <summary>
		/// Called from the constructor while each list still holds its designer rows. It scrolls to
		/// the last row and back to the first inside one update block. Any exception is shown
		/// rather than rethrown.
		/// </summary>
		private void MONODataList_PreProccess(System.Windows.Forms.ListView lv) {
			try {
				//only in MONO runtime
				lv.BeginUpdate();
				lv.EnsureVisible(lv.Items.Count - 1);
				lv.EnsureVisible(0);
				lv.EndUpdate();
			} catch (Exception ex) {
				System.Windows.Forms.MessageBox.Show(ex.Message);
			}
		}

		#endregion
	}
}
