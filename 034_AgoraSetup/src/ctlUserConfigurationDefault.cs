/*
 * A WinForms control that edits one user record: name, description, password and profile. The host
 * must call setData before the control loads, because the Load handler reads the shared user
 * object to fill the fields. New users get an editable name box and existing users a read-only
 * label. The two "..." buttons open dialogs that pick a profile or edit a password, write the
 * result back into the same user object and refresh the disabled text boxes, which the host then
 * reads through the getter methods.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Engine;
using Agora.Gateway.Standard;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for ctlUserConfigurationDefault.
	/// </summary>
	public class ctlUserConfigurationDefault : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Button cmdPasswordAssist;
		private System.Windows.Forms.Button cmdProfileAssist;
		private System.Windows.Forms.TextBox txtUserName;
		private System.Windows.Forms.TextBox txtUserProf;
		private System.Windows.Forms.TextBox txtUserPwd;
		private System.Windows.Forms.TextBox txtUserDesc;
		private System.Windows.Forms.Label lblUserNameValue;
		private System.Windows.Forms.Label lblUserPwd;
		private System.Windows.Forms.Label lblUserProf;
		private System.Windows.Forms.Label lblUserDesc;
		private System.Windows.Forms.Label lblUserName;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#region variables

		/// <summary>
		/// Supplies the icon, the culture translator and the profile list used by both dialogs.
		/// </summary>
		UserConfiguration oConfiguration = null;
		csDtoUserAdminItem oUser = null;
		/// <summary>
		/// Cached from the user in setData; the dialog handlers create them when they are still
		/// null.
		/// </summary>
		csDtoUserAdminProfile userProf = null;
		csDtoUserAdminPassword userPassword = null;
		
		/// <summary>
		/// Chooses between the editable name box and the read-only name label in the Load handler.
		/// </summary>
		bool isNew = false;
		bool IsRunningWithMONO;
		#endregion

		private void InitializeComponent()
		{
            this.cmdPasswordAssist = new System.Windows.Forms.Button();
            this.cmdProfileAssist = new System.Windows.Forms.Button();
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.txtUserProf = new System.Windows.Forms.TextBox();
            this.txtUserPwd = new System.Windows.Forms.TextBox();
            this.txtUserDesc = new System.Windows.Forms.TextBox();
            this.lblUserNameValue = new System.Windows.Forms.Label();
            this.lblUserPwd = new System.Windows.Forms.Label();
            this.lblUserProf = new System.Windows.Forms.Label();
            this.lblUserDesc = new System.Windows.Forms.Label();
            this.lblUserName = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // cmdPasswordAssist
            // 
            this.cmdPasswordAssist.Location = new System.Drawing.Point(264, 64);
            this.cmdPasswordAssist.Name = "cmdPasswordAssist";
            this.cmdPasswordAssist.Size = new System.Drawing.Size(24, 24);
            this.cmdPasswordAssist.TabIndex = 24;
            this.cmdPasswordAssist.Text = "...";
            // 
            // cmdProfileAssist
            // 
            this.cmdProfileAssist.Location = new System.Drawing.Point(264, 88);
            this.cmdProfileAssist.Name = "cmdProfileAssist";
            this.cmdProfileAssist.Size = new System.Drawing.Size(24, 24);
            this.cmdProfileAssist.TabIndex = 23;
            this.cmdProfileAssist.Text = "...";
            // 
            // txtUserName
            // 
            this.txtUserName.Location = new System.Drawing.Point(112, 16);
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(176, 18);
            this.txtUserName.TabIndex = 22;
            this.txtUserName.Text = "txtUserName";
            // 
            // txtUserProf
            // 
            this.txtUserProf.Enabled = false;
            this.txtUserProf.Location = new System.Drawing.Point(112, 88);
            this.txtUserProf.Name = "txtUserProf";
            this.txtUserProf.Size = new System.Drawing.Size(144, 18);
            this.txtUserProf.TabIndex = 21;
            this.txtUserProf.Text = "txtUserProf";
            // 
            // txtUserPwd
            // 
            this.txtUserPwd.Enabled = false;
            this.txtUserPwd.Location = new System.Drawing.Point(112, 64);
            this.txtUserPwd.Name = "txtUserPwd";
            this.txtUserPwd.PasswordChar = '*';
            this.txtUserPwd.Size = new System.Drawing.Size(144, 18);
            this.txtUserPwd.TabIndex = 20;
            this.txtUserPwd.Text = "txtUserPwd";
            // 
            // txtUserDesc
            // 
            this.txtUserDesc.Location = new System.Drawing.Point(112, 40);
            this.txtUserDesc.Name = "txtUserDesc";
            this.txtUserDesc.Size = new System.Drawing.Size(176, 18);
            this.txtUserDesc.TabIndex = 19;
            this.txtUserDesc.Text = "txtUserDesc";
            // 
            // lblUserNameValue
            // 
            this.lblUserNameValue.Location = new System.Drawing.Point(112, 16);
            this.lblUserNameValue.Name = "lblUserNameValue";
            this.lblUserNameValue.Size = new System.Drawing.Size(112, 16);
            this.lblUserNameValue.TabIndex = 18;
            this.lblUserNameValue.Text = "lblUserNameValue";
            // 
            // lblUserPwd
            // 
            this.lblUserPwd.Location = new System.Drawing.Point(16, 64);
            this.lblUserPwd.Name = "lblUserPwd";
            this.lblUserPwd.Size = new System.Drawing.Size(80, 16);
            this.lblUserPwd.TabIndex = 17;
            this.lblUserPwd.Tag = "@PASSWORD";
            this.lblUserPwd.Text = "lblUserPwd";
            // 
            // lblUserProf
            // 
            this.lblUserProf.Location = new System.Drawing.Point(16, 88);
            this.lblUserProf.Name = "lblUserProf";
            this.lblUserProf.Size = new System.Drawing.Size(80, 16);
            this.lblUserProf.TabIndex = 16;
            this.lblUserProf.Tag = "@USER_PROFILE";
            this.lblUserProf.Text = "lblUserProf";
            // 
            // lblUserDesc
            // 
            this.lblUserDesc.Location = new System.Drawing.Point(16, 40);
            this.lblUserDesc.Name = "lblUserDesc";
            this.lblUserDesc.Size = new System.Drawing.Size(80, 16);
            this.lblUserDesc.TabIndex = 15;
            this.lblUserDesc.Tag = "@DESCRIPTION";
            this.lblUserDesc.Text = "lblUserDesc";
            // 
            // lblUserName
            // 
            this.lblUserName.Location = new System.Drawing.Point(16, 16);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(80, 16);
            this.lblUserName.TabIndex = 14;
            this.lblUserName.Tag = "@NAME";
            this.lblUserName.Text = "lblUserName";
            // 
            // ctlUserConfigurationDefault
            // 
            this.Controls.Add(this.cmdPasswordAssist);
            this.Controls.Add(this.cmdProfileAssist);
            this.Controls.Add(this.txtUserName);
            this.Controls.Add(this.txtUserProf);
            this.Controls.Add(this.txtUserPwd);
            this.Controls.Add(this.txtUserDesc);
            this.Controls.Add(this.lblUserNameValue);
            this.Controls.Add(this.lblUserPwd);
            this.Controls.Add(this.lblUserProf);
            this.Controls.Add(this.lblUserDesc);
            this.Controls.Add(this.lblUserName);
            this.Name = "ctlUserConfigurationDefault";
            this.Size = new System.Drawing.Size(328, 133);
            this.ResumeLayout(false);
            this.PerformLayout();
        
		}
		public ctlUserConfigurationDefault( UserConfiguration oConfig, bool IsRunningWithMONO, bool isNew )
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.oConfiguration = oConfig;
			this.isNew = isNew;
			
			this.IsRunningWithMONO = IsRunningWithMONO;
			this.Load += new EventHandler(ctlUserConfigurationDefault_Load);
			this.cmdPasswordAssist.Click += new EventHandler( cmdPasswordAssist_Click );
			this.cmdProfileAssist.Click += new EventHandler( cmdProfileAssist_Click );
			// Anchoring left and right makes the text boxes stretch with the control's width,
			// while the buttons anchored right stay at the right edge beside them.
			this.txtUserName.Anchor = ( AnchorStyles ) ( AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right );
			this.txtUserDesc.Anchor = ( AnchorStyles ) ( AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right );
			this.txtUserPwd.Anchor = ( AnchorStyles ) ( AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right );
			this.txtUserProf.Anchor = ( AnchorStyles ) ( AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right );
			this.cmdProfileAssist.Anchor = ( AnchorStyles ) ( AnchorStyles.Top | AnchorStyles.Right );
			this.cmdPasswordAssist.Anchor = ( AnchorStyles ) ( AnchorStyles.Top | AnchorStyles.Right );
			this.Dock = DockStyle.Fill;
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Unhooks the handlers attached in the constructor.
				this.Load -= new EventHandler(ctlUserConfigurationDefault_Load);
				this.cmdPasswordAssist.Click -= new EventHandler( cmdPasswordAssist_Click );
				this.cmdProfileAssist.Click -= new EventHandler( cmdProfileAssist_Click );
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Event handlers

		/// <summary>
		/// oUser is dereferenced without a check, so setData must run before the control is shown;
		/// a missing profile or password is replaced by an empty object so the reads below cannot
		/// hit null.
		/// </summary>
		private void ctlUserConfigurationDefault_Load(object sender, EventArgs e)
		{
			//these null checks should not be req but ...
			if ( oUser.Profile == null )
				oUser.Profile = new csDtoUserAdminProfile();
			if ( oUser.Password == null )
				oUser.Password = new csDtoUserAdminPassword();
            if (isNew)
            {
                this.txtUserName.Visible = true;
                this.lblUserNameValue.Visible = false;
                this.txtUserProf.Text = "";
                this.txtUserPwd.Text = "";
            }
            else
            {
                this.txtUserName.Visible = false;
                this.lblUserNameValue.Visible = true;
            }
			// Both name controls get the code, but only the one made visible above is shown.
			this.txtUserName.Text = oUser.Code;
			this.lblUserNameValue.Text = oUser.Code;
			this.txtUserDesc.Text = oUser.Description;
			this.txtUserProf.Text = oUser.Profile.Code;
			this.txtUserPwd.Text = oUser.Password.Password;
		}

		/// <summary>
		/// These getters read the text boxes, so they return whatever the user typed, not the
		/// stored values.
		/// </summary>
		public string getUserName()
		{
			return this.txtUserName.Text;
		}
		public string getUserDesc()
		{
			return this.txtUserDesc.Text;
		}

		/// <summary>
		/// Password and profile come from the user object, since their text boxes are disabled and
		/// only change through the dialogs.
		/// </summary>
		public csDtoUserAdminPassword getPassword() 
		{
			return oUser.Password;
		}

		public csDtoUserAdminProfile getUserProfile() 
		{
			return oUser.Profile;
		}
		public void setData( csDtoUserAdminItem user )
		{
			oUser = user;
			userProf = user.Profile;
			userPassword = user.Password;
		}
		private void cmdProfileAssist_Click (object sender, EventArgs e) 
		{
			if ( userProf == null )
			{
				userProf = new csDtoUserAdminProfile();
				oUser.Profile = userProf;
			}
			frmUserConfigurationProfileSelect oForm = null;
			oForm = new frmUserConfigurationProfileSelect(oConfiguration);
			oForm.Icon = oConfiguration.icon;
			oForm.setConfigurationObject(oConfiguration);
			oForm.populateProfileList( oConfiguration.getUserProfileList() );
			Form oF = oForm;
			oConfiguration.oCulture.TransWindowsForm( ref oF, csEngineConstants.LS_LANGUAGE.LS_LANGUAGE_ENGLISH);
			// Preselects the current profile code in the dialog when one is shown.
			if ( this.txtUserProf.Text != "" )
				oForm.CODE = this.txtUserProf.Text;
			// Cancel leaves the profile unchanged.
			if ( oForm.ShowDialog() == DialogResult.Cancel )
				return;
			// The chosen code and description go into the cached profile, which is then assigned
			// back to the user.
			userProf.Code = oForm.CODE;
			userProf.Description = oForm.DESC;
			oUser.Profile = userProf;
			this.txtUserProf.Text = oForm.CODE;
			oForm.Dispose();
		}

		private void cmdPasswordAssist_Click (object sender, EventArgs e) 
		{
			frmUserConfigurationPasswordEdit oForm = new frmUserConfigurationPasswordEdit();
			oForm.setCultureObject(oConfiguration.oCulture);
			// The dialog edits the cached password, or a fresh one created here when none exists.
			if ( userPassword != null )
			{
				oForm.setPassword(userPassword);
			}
			else
			{
				userPassword = new csDtoUserAdminPassword();
				oForm.setPassword(userPassword);
			}
			oForm.Icon = oConfiguration.icon;
			Form oF = oForm;
			oConfiguration.oCulture.TransWindowsForm( ref oF, csEngineConstants.LS_LANGUAGE.LS_LANGUAGE_ENGLISH);
			// Only OK replaces the password object with what the dialog returns; the disabled text
			// box shows it masked by '*'.
			if ( oForm.ShowDialog() == DialogResult.OK )
			{
				userPassword = oForm.getPassword();
				oUser.Password = userPassword;
				this.txtUserPwd.Text = userPassword.Password;
			}
			oForm.Dispose();
		}

		#endregion
	}
}
