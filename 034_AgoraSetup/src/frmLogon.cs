/*
 * Logon dialog that collects a user name and a password: each text box's TextChanged handler
 * copies its text into a backing field, and callers read the result through USER and PWD after the
 * dialog closes with the OK or Cancel result set on the buttons. The password box masks its input
 * with '*'.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Setup;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmLogon.
	/// </summary>
	public class frmLogon : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label lblUser;
		private System.Windows.Forms.Label lblPWD;
		private System.Windows.Forms.TextBox txtUser;
		private System.Windows.Forms.TextBox txtPWD;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		//------------------------------------------------------------------------------------------

		#region Properties

		//-----------------------------------------------------------------------
		string pwd = "";
		/// <summary>
		/// Returns the last text typed in txtPWD; assigning it changes only the field, not the text
		/// box, so a later edit in the box overwrites it.
		/// </summary>
		public string PWD
		{
			get { return pwd; }
			set { pwd = value; }
		}

		//-----------------------------------------------------------------------
		string usr = "";
		public string USER 
		{ 
			get { return usr; }
			set { usr = value; }
		}

		#endregion

		//------------------------------------------------------------------------------------------

		public frmLogon()
		{
			InitializeComponent();
		}

		//------------------------------------------------------------------------------------------

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		//------------------------------------------------------------------------------------------

		private void InitializeComponent()
		{
            this.lblUser = new System.Windows.Forms.Label();
            this.lblPWD = new System.Windows.Forms.Label();
            this.txtUser = new System.Windows.Forms.TextBox();
            this.txtPWD = new System.Windows.Forms.TextBox();
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblUser
            // 
            this.lblUser.Location = new System.Drawing.Point(8, 8);
            this.lblUser.Name = "lblUser";
            this.lblUser.Size = new System.Drawing.Size(96, 16);
            this.lblUser.TabIndex = 0;
            this.lblUser.Tag = "@USER";
            this.lblUser.Text = "lblUser";
            // 
            // lblPWD
            // 
            this.lblPWD.Location = new System.Drawing.Point(8, 40);
            this.lblPWD.Name = "lblPWD";
            this.lblPWD.Size = new System.Drawing.Size(96, 16);
            this.lblPWD.TabIndex = 1;
            this.lblPWD.Tag = "@PWD";
            this.lblPWD.Text = "lblPWD";
            // 
            // txtUser
            // 
            this.txtUser.Location = new System.Drawing.Point(120, 8);
            this.txtUser.Name = "txtUser";
            this.txtUser.Size = new System.Drawing.Size(160, 20);
            this.txtUser.TabIndex = 2;
            this.txtUser.Text = "";
            this.txtUser.TextChanged += new System.EventHandler(this.txtUser_TextChanged);
            // 
            // txtPWD
            // 
            this.txtPWD.Location = new System.Drawing.Point(120, 40);
            this.txtPWD.Name = "txtPWD";
            this.txtPWD.PasswordChar = '*';
            this.txtPWD.Size = new System.Drawing.Size(160, 20);
            this.txtPWD.TabIndex = 3;
            this.txtPWD.Text = "";
            this.txtPWD.TextChanged += new System.EventHandler(this.txtPWD_TextChanged);
            // 
            // cmdOK
            // 
            this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOK.Location = new System.Drawing.Point(112, 72);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(80, 24);
            this.cmdOK.TabIndex = 4;
            this.cmdOK.Tag = "@OK";
            this.cmdOK.Text = "cmdOK";
            // 
            // cmdCancel
            // 
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(200, 72);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(80, 24);
            this.cmdCancel.TabIndex = 5;
            this.cmdCancel.Tag = "@CANCEL";
            this.cmdCancel.Text = "cmdCancel";
            // 
            // frmLogon
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(304, 108);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.txtPWD);
            this.Controls.Add(this.txtUser);
            this.Controls.Add(this.lblPWD);
            this.Controls.Add(this.lblUser);
            this.Name = "frmLogon";
            this.Tag = "@LOGON";
            this.Text = "frmLogon";
            this.ResumeLayout(false);

		}

		#region Event Handlers

		private void txtUser_TextChanged(object sender, System.EventArgs e)
		{
			// Runs on every edit, so usr matches the box's text once the user has typed.
			usr = txtUser.Text;
		}

		private void txtPWD_TextChanged(object sender, System.EventArgs e)
		{
			pwd = txtPWD.Text;
		}

		#endregion

	}
}
