/*
 * The user-defaults step of the import wizard shows the default profile and default password held
 * on UserImport. Both text boxes are disabled, so values change only through their "..." buttons.
 * Each button opens a profile selection or password edit dialog and, on OK, writes the result
 * straight to UserImport and to the text box. dataGet copies back only the profile, because the
 * password is already stored when its dialog returns OK. The group box captions are translated
 * from their Tag keys in the constructor.
 */
namespace Agora.Setup
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Agora.Gateway;


	public class ctlUserImportWizardUser : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.GroupBox gpUserProfile;
		private System.Windows.Forms.GroupBox gpPassword;
		private System.Windows.Forms.TextBox txtProfile;
		private System.Windows.Forms.Button cmdAssistProfile;
		private System.Windows.Forms.Label lblProfile;
		private System.Windows.Forms.TextBox txtPassword;
		private System.Windows.Forms.Button cmdAssistPassword;
		private System.Windows.Forms.Label lblPassword;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private UserImport oUserImport;
		private csCulture oCulture;


		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.gpUserProfile = new System.Windows.Forms.GroupBox();
			this.lblProfile = new System.Windows.Forms.Label();
			this.cmdAssistProfile = new System.Windows.Forms.Button();
			this.txtProfile = new System.Windows.Forms.TextBox();
			this.gpPassword = new System.Windows.Forms.GroupBox();
			this.lblPassword = new System.Windows.Forms.Label();
			this.cmdAssistPassword = new System.Windows.Forms.Button();
			this.txtPassword = new System.Windows.Forms.TextBox();
			this.gpUserProfile.SuspendLayout();
			this.gpPassword.SuspendLayout();
			this.SuspendLayout();
			// 
			// gpUserProfile
			// 
			this.gpUserProfile.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.gpUserProfile.Controls.Add(this.lblProfile);
			this.gpUserProfile.Controls.Add(this.cmdAssistProfile);
			this.gpUserProfile.Controls.Add(this.txtProfile);
			this.gpUserProfile.Location = new System.Drawing.Point(8, 8);
			this.gpUserProfile.Name = "gpUserProfile";
			this.gpUserProfile.Size = new System.Drawing.Size(280, 72);
			this.gpUserProfile.TabIndex = 0;
			this.gpUserProfile.TabStop = false;
			this.gpUserProfile.Tag = "@USER_PROFILE";
			this.gpUserProfile.Text = "groupBox1";
			// 
			// lblProfile
			// 
			this.lblProfile.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.lblProfile.Location = new System.Drawing.Point(8, 24);
			this.lblProfile.Name = "lblProfile";
			this.lblProfile.Size = new System.Drawing.Size(232, 16);
			this.lblProfile.TabIndex = 2;
			this.lblProfile.Tag = "@USER_PROFILE";
			this.lblProfile.Text = "User Profile";
			// 
			// cmdAssistProfile
			// 
			this.cmdAssistProfile.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdAssistProfile.Location = new System.Drawing.Point(248, 40);
			this.cmdAssistProfile.Name = "cmdAssistProfile";
			this.cmdAssistProfile.Size = new System.Drawing.Size(24, 24);
			this.cmdAssistProfile.TabIndex = 1;
			this.cmdAssistProfile.Text = "...";
			// 
			// txtProfile
			// 
			this.txtProfile.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.txtProfile.Enabled = false;
			this.txtProfile.Location = new System.Drawing.Point(8, 40);
			this.txtProfile.Name = "txtProfile";
			this.txtProfile.Size = new System.Drawing.Size(232, 18);
			this.txtProfile.TabIndex = 0;
			this.txtProfile.Text = "textBox1";
			// 
			// gpPassword
			// 
			this.gpPassword.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.gpPassword.Controls.Add(this.lblPassword);
			this.gpPassword.Controls.Add(this.cmdAssistPassword);
			this.gpPassword.Controls.Add(this.txtPassword);
			this.gpPassword.Location = new System.Drawing.Point(8, 88);
			this.gpPassword.Name = "gpPassword";
			this.gpPassword.Size = new System.Drawing.Size(280, 80);
			this.gpPassword.TabIndex = 1;
			this.gpPassword.TabStop = false;
			this.gpPassword.Tag = "@PASSWORD";
			this.gpPassword.Text = "groupBox1";
			// 
			// lblPassword
			// 
			this.lblPassword.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.lblPassword.Location = new System.Drawing.Point(8, 24);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(232, 16);
			this.lblPassword.TabIndex = 3;
			this.lblPassword.Tag = "@PASSWORD";
			this.lblPassword.Text = "Password";
			// 
			// cmdAssistPassword
			// 
			this.cmdAssistPassword.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdAssistPassword.Location = new System.Drawing.Point(248, 48);
			this.cmdAssistPassword.Name = "cmdAssistPassword";
			this.cmdAssistPassword.Size = new System.Drawing.Size(24, 24);
			this.cmdAssistPassword.TabIndex = 2;
			this.cmdAssistPassword.Text = "...";
			// 
			// txtPassword
			// 
			this.txtPassword.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right;
			this.txtPassword.Enabled = false;
			this.txtPassword.Location = new System.Drawing.Point(8, 48);
			this.txtPassword.Name = "txtPassword";
			this.txtPassword.PasswordChar = '*';
			this.txtPassword.Size = new System.Drawing.Size(232, 18);
			this.txtPassword.TabIndex = 0;
			this.txtPassword.Text = "textBox2";
			// 
			// ctlUserImportWizardUser
			// 
			this.AutoScroll = true;
			this.AutoScrollMinSize = new System.Drawing.Size(296, 208);
			this.Controls.Add(this.gpPassword);
			this.Controls.Add(this.gpUserProfile);
			this.Name = "ctlUserImportWizardUser";
			this.Size = new System.Drawing.Size(296, 208);
			this.gpUserProfile.ResumeLayout(false);
			this.gpUserProfile.PerformLayout();
			this.gpPassword.ResumeLayout(false);
			this.gpPassword.PerformLayout();
			this.ResumeLayout(false);
		}
		#endregion

		public ctlUserImportWizardUser(UserImport oUserImport, ref string err)
		{
			// err starts empty, and any exception during setup leaves its message there instead of
			// propagating.
			err = "";
			try
			{
				InitializeComponent();

				this.oUserImport = oUserImport;
				this.oCulture = oUserImport.oCulture;

				this.Load+=new EventHandler(ctlUserImportWizardUser_Load);
				cmdAssistPassword.Click +=new EventHandler(cmdAssistPassword_Click);
				cmdAssistProfile.Click +=new EventHandler(cmdAssistProfile_Click);
				// Each Tag string is passed to TransMes, and the result replaces the designer
				// placeholder caption.
				gpPassword.Text = oCulture.TransMes((string) gpPassword.Tag);
				gpUserProfile.Text = oCulture.TransMes((string) gpUserProfile.Tag);
				this.Dock = DockStyle.Fill;
			}catch(Exception ex)
			{
				err = ex.Message;
			}
		}


		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// These removals mirror the three subscriptions made in the constructor.
				this.Load-=new EventHandler(ctlUserImportWizardUser_Load);
				cmdAssistPassword.Click -=new EventHandler(cmdAssistPassword_Click);
				cmdAssistProfile.Click -=new EventHandler(cmdAssistProfile_Click);
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void ctlUserImportWizardUser_Load(object sender, EventArgs e)
		{
			populateData();
		}

		public void dataGet()
		{
			// Only the profile is copied; defaultPassword is set directly by
			// cmdAssistPassword_Click.
			oUserImport.defaultProfile = txtProfile.Text;
		}


		private void populateData()
		{
			// defaultPassword is an object, and only its Password text is shown here, masked by
			// PasswordChar.
			txtPassword.Text = oUserImport.defaultPassword.Password;
			txtProfile.Text = oUserImport.defaultProfile;
		}

	
		private void cmdAssistPassword_Click(object sender, EventArgs e)
		{
			frmUserConfigurationPasswordEdit frmPasswordEdit = new frmUserConfigurationPasswordEdit();
			frmPasswordEdit.setCultureObject(oCulture);
			// The dialog starts from the current password object, and on OK the object returned by
			// getPassword replaces it on UserImport.
			frmPasswordEdit.setPassword(oUserImport.defaultPassword);

			Form formObj = frmPasswordEdit;
			// The form is passed by ref through a Form variable, with the language fixed to EN_GB,
			// before it is shown modally.
			oUserImport.oCulture.TransWindowsForm(ref formObj, Agora.Engine.csEngineConstants.LS_LANGUAGE.EN_GB);
			if (frmPasswordEdit.ShowDialog() == DialogResult.OK) 
			{
				oUserImport.defaultPassword = frmPasswordEdit.getPassword();
				txtPassword.Text = oUserImport.defaultPassword.Password;
			}
			// The modal dialog is disposed once it has closed, whether by OK or by Cancel.
			frmPasswordEdit.Dispose();

		}

		private void cmdAssistProfile_Click(object sender, EventArgs e)
		{
			frmUserConfigurationProfileSelect frmProfSel = 
				new frmUserConfigurationProfileSelect(oUserImport);

			// The dialog lists the profiles from getUserProfileList and preselects the current
			// default; on OK its CODE becomes the new defaultProfile.
			frmProfSel.populateProfileList(oUserImport.getUserProfileList());
			frmProfSel.setSelectedProfile(oUserImport.defaultProfile);
			Form formObj = frmProfSel;
			oUserImport.oCulture.TransWindowsForm(ref formObj, Agora.Engine.csEngineConstants.LS_LANGUAGE.EN_GB);
			if (frmProfSel.ShowDialog() == DialogResult.OK)
			{
				oUserImport.defaultProfile = frmProfSel.CODE;
				txtProfile.Text = frmProfSel.CODE;
			}
			frmProfSel.Dispose();
		}
	}
}
