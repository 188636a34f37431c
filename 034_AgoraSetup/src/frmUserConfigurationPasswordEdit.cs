/*
 * Dialog for editing a user's password settings. setPassword copies a csDtoUserAdminPassword into
 * the controls, and the OK handler validates the entry. Only when every check passes does it set
 * DialogResult.OK and hide the form; getPassword then reads the controls back into a new DTO. An
 * expiry of 0 days stands for "never expires" in both directions. The validation messages are
 * translated through oCulture, so setCultureObject must be called before the user can press OK.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using Agora.Engine;
using Agora.Gateway;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmUserConfigurationPasswordEdit.
	/// </summary>
	public class frmUserConfigurationPasswordEdit : System.Windows.Forms.Form
	{
		private System.Windows.Forms.CheckBox chkMandatory;
		private System.Windows.Forms.Label lblPassword;
		private System.Windows.Forms.TextBox txtPassword;
		private System.Windows.Forms.TextBox txtConfirm;
		private System.Windows.Forms.Label lblConfirm;
		private System.Windows.Forms.GroupBox grpExpiry;
		private System.Windows.Forms.RadioButton cmbExpireNever;
		private System.Windows.Forms.RadioButton cmbExpireAfter;
		private System.Windows.Forms.Label lblExpireDays;
		private System.Windows.Forms.GroupBox grpAdvanced;
		private System.Windows.Forms.Label lblMinLength;
		private System.Windows.Forms.CheckBox chkForceComplex;
		private System.Windows.Forms.CheckBox chkForceChange;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.NumericUpDown txtExpireAfter;
		private System.Windows.Forms.NumericUpDown txtMinLength;
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Set only through setCultureObject; the OK handler dereferences it for every message it
		/// shows.
		/// </summary>
		private csCulture oCulture = null;

		/// <summary>
		/// Constructor
		/// </summary>
		public frmUserConfigurationPasswordEdit()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.chkMandatory = new System.Windows.Forms.CheckBox();
			this.lblPassword = new System.Windows.Forms.Label();
			this.txtPassword = new System.Windows.Forms.TextBox();
			this.txtConfirm = new System.Windows.Forms.TextBox();
			this.lblConfirm = new System.Windows.Forms.Label();
			this.grpExpiry = new System.Windows.Forms.GroupBox();
			this.txtExpireAfter = new System.Windows.Forms.NumericUpDown();
			this.lblExpireDays = new System.Windows.Forms.Label();
			this.cmbExpireAfter = new System.Windows.Forms.RadioButton();
			this.cmbExpireNever = new System.Windows.Forms.RadioButton();
			this.grpAdvanced = new System.Windows.Forms.GroupBox();
			this.txtMinLength = new System.Windows.Forms.NumericUpDown();
			this.chkForceComplex = new System.Windows.Forms.CheckBox();
			this.lblMinLength = new System.Windows.Forms.Label();
			this.chkForceChange = new System.Windows.Forms.CheckBox();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOK = new System.Windows.Forms.Button();
			this.grpExpiry.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtExpireAfter)).BeginInit();
			this.grpAdvanced.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtMinLength)).BeginInit();
			this.SuspendLayout();
			// 
			// chkMandatory
			// 
			this.chkMandatory.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.chkMandatory.Location = new System.Drawing.Point(16, 16);
			this.chkMandatory.Name = "chkMandatory";
			this.chkMandatory.Size = new System.Drawing.Size(350, 16);
			this.chkMandatory.TabIndex = 0;
			this.chkMandatory.Tag = "@MANDATORY";
			this.chkMandatory.Text = "Mandatory";
			// 
			// lblPassword
			// 
			this.lblPassword.Location = new System.Drawing.Point(16, 80);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(112, 16);
			this.lblPassword.TabIndex = 1;
			this.lblPassword.Tag = "@PASSWORD";
			this.lblPassword.Text = "Password";
			// 
			// txtPassword
			// 
			this.txtPassword.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.txtPassword.Location = new System.Drawing.Point(16, 96);
			this.txtPassword.Name = "txtPassword";
			this.txtPassword.PasswordChar = '*';
			this.txtPassword.Size = new System.Drawing.Size(309, 20);
			this.txtPassword.TabIndex = 2;
			// 
			// txtConfirm
			// 
			this.txtConfirm.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.txtConfirm.Location = new System.Drawing.Point(16, 144);
			this.txtConfirm.Name = "txtConfirm";
			this.txtConfirm.PasswordChar = '*';
			this.txtConfirm.Size = new System.Drawing.Size(309, 20);
			this.txtConfirm.TabIndex = 4;
			// 
			// lblConfirm
			// 
			this.lblConfirm.Location = new System.Drawing.Point(16, 128);
			this.lblConfirm.Name = "lblConfirm";
			this.lblConfirm.Size = new System.Drawing.Size(112, 16);
			this.lblConfirm.TabIndex = 3;
			this.lblConfirm.Tag = "@PASSWORD_CONF";
			this.lblConfirm.Text = "Confirm Password";
			// 
			// grpExpiry
			// 
			this.grpExpiry.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.grpExpiry.Controls.Add(this.txtExpireAfter);
			this.grpExpiry.Controls.Add(this.lblExpireDays);
			this.grpExpiry.Controls.Add(this.cmbExpireAfter);
			this.grpExpiry.Controls.Add(this.cmbExpireNever);
			this.grpExpiry.Location = new System.Drawing.Point(16, 196);
			this.grpExpiry.Name = "grpExpiry";
			this.grpExpiry.Size = new System.Drawing.Size(366, 72);
			this.grpExpiry.TabIndex = 5;
			this.grpExpiry.TabStop = false;
			this.grpExpiry.Tag = "@EXPIRY_DATE";
			this.grpExpiry.Text = "Expiry";
			// 
			// txtExpireAfter
			// 
			this.txtExpireAfter.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.txtExpireAfter.Location = new System.Drawing.Point(253, 40);
			this.txtExpireAfter.Maximum = new decimal(new int[] {
																 365,
																 0,
																 0,
																 0});
			this.txtExpireAfter.Minimum = new decimal(new int[] {
																 1,
																 0,
																 0,
																 -2147483648});
			this.txtExpireAfter.Name = "txtExpireAfter";
			this.txtExpireAfter.Size = new System.Drawing.Size(56, 20);
			this.txtExpireAfter.TabIndex = 4;
			// 
			// lblExpireDays
			// 
			this.lblExpireDays.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.lblExpireDays.Location = new System.Drawing.Point(310, 48);
			this.lblExpireDays.Name = "lblExpireDays";
			this.lblExpireDays.Size = new System.Drawing.Size(48, 16);
			this.lblExpireDays.TabIndex = 3;
			this.lblExpireDays.Tag = "@DAYS";
			this.lblExpireDays.Text = "days";
			// 
			// cmbExpireAfter
			// 
			this.cmbExpireAfter.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.cmbExpireAfter.Location = new System.Drawing.Point(8, 48);
			this.cmbExpireAfter.Name = "cmbExpireAfter";
			this.cmbExpireAfter.Size = new System.Drawing.Size(230, 16);
			this.cmbExpireAfter.TabIndex = 1;
			this.cmbExpireAfter.Tag = "@EXPIRIES_AFTER";
			this.cmbExpireAfter.Text = "Expire after";
			// 
			// cmbExpireNever
			// 
			this.cmbExpireNever.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.cmbExpireNever.Location = new System.Drawing.Point(8, 16);
			this.cmbExpireNever.Name = "cmbExpireNever";
			this.cmbExpireNever.Size = new System.Drawing.Size(230, 16);
			this.cmbExpireNever.TabIndex = 0;
			this.cmbExpireNever.Tag = "@EXPIRES_NEVER";
			this.cmbExpireNever.Text = "Never Expires";
			// 
			// grpAdvanced
			// 
			this.grpAdvanced.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.grpAdvanced.Controls.Add(this.txtMinLength);
			this.grpAdvanced.Controls.Add(this.chkForceComplex);
			this.grpAdvanced.Controls.Add(this.lblMinLength);
			this.grpAdvanced.Location = new System.Drawing.Point(16, 292);
			this.grpAdvanced.Name = "grpAdvanced";
			this.grpAdvanced.Size = new System.Drawing.Size(366, 88);
			this.grpAdvanced.TabIndex = 6;
			this.grpAdvanced.TabStop = false;
			this.grpAdvanced.Tag = "@CHART_ADVANCED";
			this.grpAdvanced.Text = "Advanced";
			// 
			// txtMinLength
			// 
			this.txtMinLength.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.txtMinLength.Location = new System.Drawing.Point(301, 24);
			this.txtMinLength.Maximum = new decimal(new int[] {
																  365,
																  0,
																  0,
																  0});
			this.txtMinLength.Name = "txtMinLength";
			this.txtMinLength.Size = new System.Drawing.Size(56, 20);
			this.txtMinLength.TabIndex = 5;
			// 
			// chkForceComplex
			// 
			this.chkForceComplex.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.chkForceComplex.Location = new System.Drawing.Point(16, 56);
			this.chkForceComplex.Name = "chkForceComplex";
			this.chkForceComplex.Size = new System.Drawing.Size(342, 16);
			this.chkForceComplex.TabIndex = 2;
			this.chkForceComplex.Tag = "@PASSWORD_COMPX";
			this.chkForceComplex.Text = "Passwords must meet complexity requirements";
			// 
			// lblMinLength
			// 
			this.lblMinLength.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.lblMinLength.Location = new System.Drawing.Point(16, 24);
			this.lblMinLength.Name = "lblMinLength";
			this.lblMinLength.Size = new System.Drawing.Size(270, 16);
			this.lblMinLength.TabIndex = 0;
			this.lblMinLength.Tag = "@PASSWORD_MINLN";
			this.lblMinLength.Text = "Minimum Password Length";
			// 
			// chkForceChange
			// 
			this.chkForceChange.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.chkForceChange.Location = new System.Drawing.Point(16, 48);
			this.chkForceChange.Name = "chkForceChange";
			this.chkForceChange.Size = new System.Drawing.Size(350, 16);
			this.chkForceChange.TabIndex = 3;
			this.chkForceChange.Tag = "@PASSWORD_FORCE";
			this.chkForceChange.Text = "Force user to change password on next login";
			// 
			// cmdCancel
			// 
			this.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(310, 388);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 25);
			this.cmdCancel.TabIndex = 8;
			this.cmdCancel.Tag = "@CANCEL";
			this.cmdCancel.Text = "cmdCancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// cmdOK
			// 
			this.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.cmdOK.Location = new System.Drawing.Point(230, 388);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(75, 25);
			this.cmdOK.TabIndex = 7;
			this.cmdOK.Tag = "@OK";
			this.cmdOK.Text = "cmdOK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// frmUserConfigurationPasswordEdit
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(390, 416);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdOK);
			this.Controls.Add(this.grpAdvanced);
			this.Controls.Add(this.grpExpiry);
			this.Controls.Add(this.txtConfirm);
			this.Controls.Add(this.lblConfirm);
			this.Controls.Add(this.txtPassword);
			this.Controls.Add(this.lblPassword);
			this.Controls.Add(this.chkMandatory);
			this.Controls.Add(this.chkForceChange);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Name = "frmUserConfigurationPasswordEdit";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "@USER_DETAILS";
			this.Text = "frmUserConfigurationPasswordEdit";
			this.grpExpiry.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtExpireAfter)).EndInit();
			this.grpAdvanced.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.txtMinLength)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		public void setCultureObject(csCulture culture)
		{
			oCulture = culture;
		}

		public void setPassword(csDtoUserAdminPassword pwd)
		{
			txtPassword.Text = pwd.Password;
			txtConfirm.Text = pwd.Password;
			// NumericUpDown throws if the value lies outside its Minimum/Maximum, so an
			// ExpiresAfterDays above 365 fails here, as does a MinLength above 365 further down.
			txtExpireAfter.Value = pwd.ExpiresAfterDays;

			// Zero days selects the "never" radio button; any other value selects "expire after"
			// and leaves the count in the spin box.
			if (pwd.ExpiresAfterDays == 0)
			{
				cmbExpireAfter.Checked = false;
				cmbExpireNever.Checked = true;
			}
			else
			{
				cmbExpireAfter.Checked = true;
				cmbExpireNever.Checked = false;
			}
			
			txtMinLength.Value = pwd.MinLength;
			chkMandatory.Checked = pwd.IsMandatory;
			chkForceChange.Checked = pwd.ForceChange;
			chkForceComplex.Checked = pwd.IsComplex;
		}

		public csDtoUserAdminPassword getPassword()
		{
			csDtoUserAdminPassword pwd = new csDtoUserAdminPassword();
			pwd.Password = txtPassword.Text;
			pwd.IsMandatory = chkMandatory.Checked;
			pwd.ForceChange = chkForceChange.Checked;
			pwd.IsComplex = chkForceComplex.Checked;
			// Convert.ToInt16 is enough because the spin box caps the value at 365.
			pwd.MinLength = Convert.ToInt16(txtMinLength.Value);

			// Either "never" or a zero count stores 0. For example, "Expire after" with 30 stores
			// 30, while "never" with 30 still in the box stores 0.
			if (cmbExpireNever.Checked || txtExpireAfter.Value == 0)
			{
				pwd.ExpiresAfterDays = 0;
			}
			else
			{
				pwd.ExpiresAfterDays = Convert.ToInt32(txtExpireAfter.Value);
			}

			return pwd;
		}

		/// <summary>
		/// Hides without validating; the caller gets Cancel from the button's DialogResult property
		/// set in InitializeComponent.
		/// </summary>
		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			this.Hide();
		}

		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			// Checks run in this order and stop at the first failure, leaving the dialog open. The
			// text is not trimmed, so spaces count toward length.
			if( txtConfirm.Text != txtPassword.Text )
			{
				MessageBox.Show(oCulture.TransMesPlus("@PASSWORD_1_2"),
									oCulture.TransMesPlus("@INVALID_PWD"));
				return;
			}

			if (chkMandatory.Checked && txtPassword.Text == "")
			{
				MessageBox.Show(oCulture.TransMesPlus("@PASSWORD_MAN"),
									oCulture.TransMesPlus("@INVALID_PWD"));
				return;
			}

			// A minimum of zero disables this rule. With a minimum of 8, "secret" (6 characters)
			// is rejected and the message receives "8". An empty password that is not mandatory is
			// also rejected here whenever the minimum is above zero.
			if (Convert.ToInt32(txtMinLength.Value) > 0)
			{
				if (txtPassword.Text.Length < Convert.ToInt32(txtMinLength.Value))
				{
					MessageBox.Show(oCulture.TransMes("@PASSWORD_SHORT", 
						Convert.ToString(txtMinLength.Value), "", "", "", ""),
						oCulture.TransMesPlus("@INVALID_PWD"));
					return;
				}
			}

			// A complex password needs at least 6 characters plus characters from at least three
			// of the five groups counted below.
			if (chkForceComplex.Checked == true)
			{
				string pwd = txtPassword.Text;

				if (pwd.Length < 6)
				{
					MessageBox.Show(oCulture.TransMes("@PASSWORD_SHORT", 
						Convert.ToString(6), "", "", "", ""),
						oCulture.TransMesPlus("@INVALID_PWD"));
					return;
				}

				//first count the occurrence of each group
				int groupcount = 0;    
				Regex r;         

				r = new Regex("[a-z]");     
				MatchCollection mc1 = r.Matches(pwd);    // lower case letters

				if(mc1.Count > 0)
				{
					groupcount++;
				}

				r = new Regex("[A-Z]");
				MatchCollection mc2 = r.Matches(pwd);   // upper case letters

				if(mc2.Count > 0)
				{
					groupcount++;
				}

				r = new Regex(@"\d");
				MatchCollection mc3 = r.Matches(pwd);   // numbers

				if(mc3.Count > 0)
				{
					groupcount++;
				}

				r = new Regex(@"\W");
				MatchCollection mc4 = r.Matches(pwd);   // non-word characters

				if(mc4.Count > 0)
				{
					groupcount++;
				}

				r = new Regex(@"\p{Lo}");
				MatchCollection mc5 = r.Matches(pwd);   // letters without case

				if(mc5.Count > 0)
				{
					groupcount++;
				}

				// Example: "abc12!" hits lower case, digits and non-word characters, giving 3 and
				// passing; "abcdef1" gives 2 and is rejected.
				if (groupcount < 3)
				{
					MessageBox.Show(oCulture.TransMes("@PASSWORD_COMPX", 
						"", "", "", "", ""),
						oCulture.TransMesPlus("@INVALID_PWD"));
					return;
				}
			}
			// The form is hidden rather than closed, so the caller can still read the controls
			// through getPassword afterwards.
			this.DialogResult = DialogResult.OK;
			this.Hide();
		}
	}
}
