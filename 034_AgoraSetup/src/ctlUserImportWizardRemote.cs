/*
 * The remote-user step of the import wizard: a default password, its confirmation and a default
 * remote group, all held on the shared UserImport object. Load copies the three values into the
 * text boxes, getData copies them back, and getPasswordConfirm returns the confirmation text
 * alone. The group text box is disabled, so the group is chosen through the "..." button, which
 * opens a selection dialog filled from UserImport and stores the choice both on UserImport and in
 * the text box.
 */
namespace Agora.Setup
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Agora.Gateway;


	public class ctlUserImportWizardRemote : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Label lblPassword;
		private System.Windows.Forms.Label lblConfirm;
		private System.Windows.Forms.Label lblRemoteGroup;
		private System.Windows.Forms.TextBox txtRemoteGroup;
		private System.Windows.Forms.TextBox txtConfirm;
		private System.Windows.Forms.TextBox txtPassword;
		private System.Windows.Forms.Button cmdRemoteGroupAssist;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private UserImport oUserImport;
		private UserRemote oUserRemote;
		private csCulture oCulture;


		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.lblPassword = new System.Windows.Forms.Label();
			this.lblConfirm = new System.Windows.Forms.Label();
			this.lblRemoteGroup = new System.Windows.Forms.Label();
			this.txtRemoteGroup = new System.Windows.Forms.TextBox();
			this.txtConfirm = new System.Windows.Forms.TextBox();
			this.txtPassword = new System.Windows.Forms.TextBox();
			this.cmdRemoteGroupAssist = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lblPassword
			// 
			this.lblPassword.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.lblPassword.Location = new System.Drawing.Point(8, 8);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(272, 16);
			this.lblPassword.TabIndex = 0;
			this.lblPassword.Tag = "@PASSWORD";
			this.lblPassword.Text = "Password";
			// 
			// lblConfirm
			// 
			this.lblConfirm.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.lblConfirm.Location = new System.Drawing.Point(8, 64);
			this.lblConfirm.Name = "lblConfirm";
			this.lblConfirm.Size = new System.Drawing.Size(272, 16);
			this.lblConfirm.TabIndex = 1;
			this.lblConfirm.Tag = "@PASSWORD_CONF";
			this.lblConfirm.Text = "Confirm";
			// 
			// lblRemoteGroup
			// 
			this.lblRemoteGroup.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.lblRemoteGroup.Location = new System.Drawing.Point(8, 128);
			this.lblRemoteGroup.Name = "lblRemoteGroup";
			this.lblRemoteGroup.Size = new System.Drawing.Size(272, 16);
			this.lblRemoteGroup.TabIndex = 2;
			this.lblRemoteGroup.Tag = "@USER_GROUP";
			this.lblRemoteGroup.Text = "label1";
			// 
			// txtRemoteGroup
			// 
			this.txtRemoteGroup.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.txtRemoteGroup.Enabled = false;
			this.txtRemoteGroup.Location = new System.Drawing.Point(8, 152);
			this.txtRemoteGroup.Name = "txtRemoteGroup";
			this.txtRemoteGroup.Size = new System.Drawing.Size(240, 20);
			this.txtRemoteGroup.TabIndex = 3;
			this.txtRemoteGroup.Text = "textBox1";
			// 
			// txtConfirm
			// 
			this.txtConfirm.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.txtConfirm.Location = new System.Drawing.Point(8, 88);
			this.txtConfirm.Name = "txtConfirm";
			this.txtConfirm.PasswordChar = '*';
			this.txtConfirm.Size = new System.Drawing.Size(272, 20);
			this.txtConfirm.TabIndex = 4;
			// 
			// txtPassword
			// 
			this.txtPassword.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.txtPassword.Location = new System.Drawing.Point(8, 32);
			this.txtPassword.Name = "txtPassword";
			this.txtPassword.PasswordChar = '*';
			this.txtPassword.Size = new System.Drawing.Size(272, 20);
			this.txtPassword.TabIndex = 5;
			// 
			// cmdRemoteGroupAssist
			// 
			this.cmdRemoteGroupAssist.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.cmdRemoteGroupAssist.Location = new System.Drawing.Point(256, 152);
			this.cmdRemoteGroupAssist.Name = "cmdRemoteGroupAssist";
			this.cmdRemoteGroupAssist.Size = new System.Drawing.Size(24, 24);
			this.cmdRemoteGroupAssist.TabIndex = 6;
			this.cmdRemoteGroupAssist.Text = "...";
			// 
			// ctlUserImportWizardRemote
			// 
			this.AutoScroll = true;
			this.AutoScrollMinSize = new System.Drawing.Size(296, 208);
			this.Controls.Add(this.cmdRemoteGroupAssist);
			this.Controls.Add(this.txtPassword);
			this.Controls.Add(this.txtConfirm);
			this.Controls.Add(this.txtRemoteGroup);
			this.Controls.Add(this.lblRemoteGroup);
			this.Controls.Add(this.lblConfirm);
			this.Controls.Add(this.lblPassword);
			this.Name = "ctlUserImportWizardRemote";
			this.Size = new System.Drawing.Size(296, 208);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

		public ctlUserImportWizardRemote(UserImport oUserImport, UserRemote oUserRemote, ref string err)
		{
			// err is cleared first, so an empty err after construction means setup completed
			// without an exception.
			err = "";
			try
			{
				InitializeComponent();

				this.oUserImport = oUserImport;
				this.oUserRemote = oUserRemote;
				this.oCulture = oUserImport.oCulture;

				this.Load+=new EventHandler(ctlUserImportWizardRemote_Load);
				cmdRemoteGroupAssist.Click +=new EventHandler(cmdRemoteGroupAssist_Click);
			}catch(Exception ex)
			{
				err = ex.Message;
			}
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				this.Load-=new EventHandler(ctlUserImportWizardRemote_Load);
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		
		private void ctlUserImportWizardRemote_Load(object sender, EventArgs e)
		{
			dataPopulate();
		}

		/// <summary>
		/// Populate all the data from entered screen settings
		/// </summary>
		public void getData()
		{
			// The values are copied as typed; nothing here compares the password with its
			// confirmation.
			oUserImport.defaultRemoteGroup = txtRemoteGroup.Text;
			oUserImport.defaultRemotePassword = txtPassword.Text;
			oUserImport.defaultRemotePasswordConfirm = txtConfirm.Text;
		}

		public string getPasswordConfirm()
		{
			return txtConfirm.Text;
		}


		private void dataPopulate()
		{
			txtRemoteGroup.Text = oUserImport.defaultRemoteGroup;
			txtPassword.Text = oUserImport.defaultRemotePassword;
			txtConfirm.Text = oUserImport.defaultRemotePasswordConfirm;
		}

		private void cmdRemoteGroupAssist_Click(object sender, EventArgs e)
		{
			frmUserRemoteGroupSelect frmUserRmtGrpSel = null;
			string err = "";
			try
			{
				// The dialog is filled with UserImport's remote group list and preselects the
				// current default group before it is shown.
				frmUserRmtGrpSel = new frmUserRemoteGroupSelect(oUserRemote);
				frmUserRmtGrpSel.refreshRemoteUserGroups(
					oUserImport.getRemoteGroupList(ref err), ref err);
				frmUserRmtGrpSel.setSelectedUserGroup(oUserImport.defaultRemoteGroup);
				Form formObj = frmUserRmtGrpSel;
				// TransWindowsForm takes a Form by ref, hence the copy into a Form variable; the
				// language argument is fixed to EN_GB.
				oUserImport.oCulture.TransWindowsForm(ref formObj, Agora.Engine.csEngineConstants.LS_LANGUAGE.EN_GB);
				// Only OK changes state; Cancel leaves defaultRemoteGroup and the text box as they
				// were.
				if (frmUserRmtGrpSel.ShowDialog() == DialogResult.OK)
				{
					oUserImport.defaultRemoteGroup = frmUserRmtGrpSel.getSelectedUserGroup();
					txtRemoteGroup.Text = frmUserRmtGrpSel.getSelectedUserGroup();
				}
			}
			catch(Exception ex)
			{ 
				// Any exception from building, filling or showing the dialog is reported in a
				// message box instead of reaching the wizard.
				MessageBox.Show(ex.Message, "Group Selection Window Error");
			}
			finally
			{
				// The dialog is disposed whether it returned OK, was cancelled or threw; the null
				// check covers a failure in its constructor.
				if (frmUserRmtGrpSel != null) frmUserRmtGrpSel.Dispose();
			}
		}
	}
}
