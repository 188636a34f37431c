namespace Agora.Setup
{
    partial class ctlUserProfileProductUserMapping
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.CheckBox chkUserSecurityEnabled;
        private System.Windows.Forms.GroupBox grpUserMapping;
        private System.Windows.Forms.Label lblMappedUserID;
        private System.Windows.Forms.TextBox txtMappedUserID;
        private System.Windows.Forms.TextBox txtMappedUserName;
        private System.Windows.Forms.Label lblMappedUserName;
        private System.Windows.Forms.Button cmdMappedUserAssist;
        private System.Windows.Forms.GroupBox grpUserMappingAttributes;
        private System.Windows.Forms.TextBox txtMappedUserPassword;
        private System.Windows.Forms.Label lblMappedUserPassword;
        private System.Windows.Forms.TextBox txtMappedUserOther;
        private System.Windows.Forms.Label lblMappedUserOther;

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.chkUserSecurityEnabled = new System.Windows.Forms.CheckBox();
            this.grpUserMapping = new System.Windows.Forms.GroupBox();
            this.cmdMappedUserAssist = new System.Windows.Forms.Button();
            this.txtMappedUserName = new System.Windows.Forms.TextBox();
            this.lblMappedUserName = new System.Windows.Forms.Label();
            this.txtMappedUserID = new System.Windows.Forms.TextBox();
            this.lblMappedUserID = new System.Windows.Forms.Label();
            this.grpUserMappingAttributes = new System.Windows.Forms.GroupBox();
            this.txtMappedUserPassword = new System.Windows.Forms.TextBox();
            this.lblMappedUserPassword = new System.Windows.Forms.Label();
            this.txtMappedUserOther = new System.Windows.Forms.TextBox();
            this.lblMappedUserOther = new System.Windows.Forms.Label();
            this.grpUserMapping.SuspendLayout();
            this.grpUserMappingAttributes.SuspendLayout();
            this.SuspendLayout();
            // 
            // chkUserSecurityEnabled
            // 
            this.chkUserSecurityEnabled.Location = new System.Drawing.Point(16, 8);
            this.chkUserSecurityEnabled.Name = "chkUserSecurityEnabled";
            this.chkUserSecurityEnabled.Size = new System.Drawing.Size(336, 16);
            this.chkUserSecurityEnabled.TabIndex = 0;
            this.chkUserSecurityEnabled.Tag = "@USER_SECURITY";
            this.chkUserSecurityEnabled.Text = "User Security";
            // 
            // grpUserMapping
            // 
            this.grpUserMapping.Controls.Add(this.cmdMappedUserAssist);
            this.grpUserMapping.Controls.Add(this.txtMappedUserName);
            this.grpUserMapping.Controls.Add(this.lblMappedUserName);
            this.grpUserMapping.Controls.Add(this.txtMappedUserID);
            this.grpUserMapping.Controls.Add(this.lblMappedUserID);
            this.grpUserMapping.Location = new System.Drawing.Point(16, 40);
            this.grpUserMapping.Name = "grpUserMapping";
            this.grpUserMapping.Size = new System.Drawing.Size(336, 112);
            this.grpUserMapping.TabIndex = 1;
            this.grpUserMapping.TabStop = false;
            this.grpUserMapping.Tag = "@USER_MAPPING";
            this.grpUserMapping.Text = "User Mapping";
            // 
            // cmdMappedUserAssist
            // 
            this.cmdMappedUserAssist.Location = new System.Drawing.Point(296, 16);
            this.cmdMappedUserAssist.Name = "cmdMappedUserAssist";
            this.cmdMappedUserAssist.Size = new System.Drawing.Size(24, 24);
            this.cmdMappedUserAssist.TabIndex = 4;
            this.cmdMappedUserAssist.Text = "...";
            // 
            // txtMappedUserName
            // 
            this.txtMappedUserName.Location = new System.Drawing.Point(136, 60);
            this.txtMappedUserName.Name = "txtMappedUserName";
            this.txtMappedUserName.Size = new System.Drawing.Size(184, 20);
            this.txtMappedUserName.TabIndex = 3;
            this.txtMappedUserName.Text = "textBox2";
            // 
            // lblMappedUserName
            // 
            this.lblMappedUserName.Location = new System.Drawing.Point(8, 64);
            this.lblMappedUserName.Name = "lblMappedUserName";
            this.lblMappedUserName.Size = new System.Drawing.Size(112, 16);
            this.lblMappedUserName.TabIndex = 2;
            this.lblMappedUserName.Tag = "@USER_NAME";
            this.lblMappedUserName.Text = "User Name";
            // 
            // txtMappedUserID
            // 
            this.txtMappedUserID.Location = new System.Drawing.Point(136, 16);
            this.txtMappedUserID.Name = "txtMappedUserID";
            this.txtMappedUserID.Size = new System.Drawing.Size(152, 20);
            this.txtMappedUserID.TabIndex = 1;
            this.txtMappedUserID.Text = "textBox1";
            // 
            // lblMappedUserID
            // 
            this.lblMappedUserID.Location = new System.Drawing.Point(8, 24);
            this.lblMappedUserID.Name = "lblMappedUserID";
            this.lblMappedUserID.Size = new System.Drawing.Size(112, 16);
            this.lblMappedUserID.TabIndex = 0;
            this.lblMappedUserID.Tag = "@USERID";
            this.lblMappedUserID.Text = "User ID";
            // 
            // grpUserMappingAttributes
            // 
            this.grpUserMappingAttributes.Controls.Add(this.txtMappedUserPassword);
            this.grpUserMappingAttributes.Controls.Add(this.lblMappedUserPassword);
            this.grpUserMappingAttributes.Controls.Add(this.txtMappedUserOther);
            this.grpUserMappingAttributes.Controls.Add(this.lblMappedUserOther);
            this.grpUserMappingAttributes.Location = new System.Drawing.Point(16, 168);
            this.grpUserMappingAttributes.Name = "grpUserMappingAttributes";
            this.grpUserMappingAttributes.Size = new System.Drawing.Size(336, 104);
            this.grpUserMappingAttributes.TabIndex = 2;
            this.grpUserMappingAttributes.TabStop = false;
            this.grpUserMappingAttributes.Tag = "@ATTRIBUTE";
            this.grpUserMappingAttributes.Text = "Attributes";
            // 
            // txtMappedUserPassword
            // 
            this.txtMappedUserPassword.Location = new System.Drawing.Point(140, 68);
            this.txtMappedUserPassword.Name = "txtMappedUserPassword";
            this.txtMappedUserPassword.Size = new System.Drawing.Size(184, 20);
            this.txtMappedUserPassword.TabIndex = 7;
            this.txtMappedUserPassword.Text = "textBox2";
            // 
            // lblMappedUserPassword
            // 
            this.lblMappedUserPassword.Location = new System.Drawing.Point(12, 68);
            this.lblMappedUserPassword.Name = "lblMappedUserPassword";
            this.lblMappedUserPassword.Size = new System.Drawing.Size(112, 16);
            this.lblMappedUserPassword.TabIndex = 6;
            this.lblMappedUserPassword.Tag = "@PASSWORD";
            this.lblMappedUserPassword.Text = "Password";
            // 
            // txtMappedUserOther
            // 
            this.txtMappedUserOther.Location = new System.Drawing.Point(140, 26);
            this.txtMappedUserOther.Name = "txtMappedUserOther";
            this.txtMappedUserOther.Size = new System.Drawing.Size(180, 20);
            this.txtMappedUserOther.TabIndex = 5;
            this.txtMappedUserOther.Text = "textBox1";
            // 
            // lblMappedUserOther
            // 
            this.lblMappedUserOther.Location = new System.Drawing.Point(12, 28);
            this.lblMappedUserOther.Name = "lblMappedUserOther";
            this.lblMappedUserOther.Size = new System.Drawing.Size(112, 16);
            this.lblMappedUserOther.TabIndex = 4;
            this.lblMappedUserOther.Tag = "@OTHER";
            this.lblMappedUserOther.Text = "Other";
            // 
            // ctlUserProfileProductUserMapping
            // 
            this.AutoScroll = true;
            this.AutoScrollMinSize = new System.Drawing.Size(368, 288);
            this.Controls.Add(this.grpUserMappingAttributes);
            this.Controls.Add(this.grpUserMapping);
            this.Controls.Add(this.chkUserSecurityEnabled);
            this.Name = "ctlUserProfileProductUserMapping";
            this.Size = new System.Drawing.Size(368, 288);
            this.grpUserMapping.ResumeLayout(false);
            this.grpUserMappingAttributes.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
