using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.Setup
{
    partial class ctlSerialisationEditVision
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Load -= new System.EventHandler(this.ctlSerialisationEdit_Load);
                this.cmdSave.Click -= new System.EventHandler(this.cmdSave_Click);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.picProductIcon = new System.Windows.Forms.PictureBox();
            this.lblEndUser = new System.Windows.Forms.Label();
            this.lblLicenceNo = new System.Windows.Forms.Label();
            this.lblSoftwareSupplier = new System.Windows.Forms.Label();
            this.lblExpiryDate = new System.Windows.Forms.Label();
            this.lblSerialisationCode = new System.Windows.Forms.Label();
            this.lblExpiryWarning = new System.Windows.Forms.Label();
            this.txtEndUser = new System.Windows.Forms.TextBox();
            this.txtLicNo = new System.Windows.Forms.TextBox();
            this.txtSupplier = new System.Windows.Forms.TextBox();
            this.txtCode = new System.Windows.Forms.TextBox();
            this.txtWarning = new System.Windows.Forms.NumericUpDown();
            this.dtExpiry = new System.Windows.Forms.DateTimePicker();
            this.lblExpiryDays = new System.Windows.Forms.Label();
            this.cmdSave = new System.Windows.Forms.Button();
            this.lblUserCount = new System.Windows.Forms.Label();
            this.txtNumUsers = new System.Windows.Forms.NumericUpDown();
            ((System.ComponentModel.ISupportInitialize)(this.picProductIcon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtWarning)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNumUsers)).BeginInit();
            this.SuspendLayout();
            // 
            // picProductIcon
            // 
            this.picProductIcon.Location = new System.Drawing.Point(8, 16);
            this.picProductIcon.Name = "picProductIcon";
            this.picProductIcon.Size = new System.Drawing.Size(64, 64);
            this.picProductIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.picProductIcon.TabIndex = 0;
            this.picProductIcon.TabStop = false;
            // 
            // lblEndUser
            // 
            this.lblEndUser.Location = new System.Drawing.Point(8, 96);
            this.lblEndUser.Name = "lblEndUser";
            this.lblEndUser.Size = new System.Drawing.Size(168, 16);
            this.lblEndUser.TabIndex = 1;
            this.lblEndUser.Tag = "@USER_END";
            this.lblEndUser.Text = "End User";
            // 
            // lblLicenceNo
            // 
            this.lblLicenceNo.Location = new System.Drawing.Point(8, 128);
            this.lblLicenceNo.Name = "lblLicenceNo";
            this.lblLicenceNo.Size = new System.Drawing.Size(168, 16);
            this.lblLicenceNo.TabIndex = 2;
            this.lblLicenceNo.Tag = "@LICENSEE_NO";
            this.lblLicenceNo.Text = "Licence Number";
            // 
            // lblSoftwareSupplier
            // 
            this.lblSoftwareSupplier.Location = new System.Drawing.Point(8, 160);
            this.lblSoftwareSupplier.Name = "lblSoftwareSupplier";
            this.lblSoftwareSupplier.Size = new System.Drawing.Size(168, 16);
            this.lblSoftwareSupplier.TabIndex = 3;
            this.lblSoftwareSupplier.Tag = "@SOFT_SUPPLIER";
            this.lblSoftwareSupplier.Text = "Software Supplier";
            // 
            // lblExpiryDate
            // 
            this.lblExpiryDate.Location = new System.Drawing.Point(8, 192);
            this.lblExpiryDate.Name = "lblExpiryDate";
            this.lblExpiryDate.Size = new System.Drawing.Size(168, 16);
            this.lblExpiryDate.TabIndex = 4;
            this.lblExpiryDate.Tag = "@EXPIRY_DATE";
            this.lblExpiryDate.Text = "Expiry Date";
            // 
            // lblSerialisationCode
            // 
            this.lblSerialisationCode.Location = new System.Drawing.Point(8, 256);
            this.lblSerialisationCode.Name = "lblSerialisationCode";
            this.lblSerialisationCode.Size = new System.Drawing.Size(168, 16);
            this.lblSerialisationCode.TabIndex = 5;
            this.lblSerialisationCode.Tag = "@SERIAL_CODE";
            this.lblSerialisationCode.Text = "Serialisation Code";
            // 
            // lblExpiryWarning
            // 
            this.lblExpiryWarning.Location = new System.Drawing.Point(8, 288);
            this.lblExpiryWarning.Name = "lblExpiryWarning";
            this.lblExpiryWarning.Size = new System.Drawing.Size(168, 39);
            this.lblExpiryWarning.TabIndex = 6;
            this.lblExpiryWarning.Tag = "@SERIAL_EXPIRY";
            this.lblExpiryWarning.Text = "Expiry Warning Message";
            // 
            // txtEndUser
            // 
            this.txtEndUser.Location = new System.Drawing.Point(192, 96);
            this.txtEndUser.Name = "txtEndUser";
            this.txtEndUser.Size = new System.Drawing.Size(150, 18);
            this.txtEndUser.TabIndex = 7;
            this.txtEndUser.Text = "textBox1";
            // 
            // txtLicNo
            // 
            this.txtLicNo.Location = new System.Drawing.Point(192, 128);
            this.txtLicNo.Name = "txtLicNo";
            this.txtLicNo.Size = new System.Drawing.Size(150, 18);
            this.txtLicNo.TabIndex = 8;
            this.txtLicNo.Text = "textBox2";
            // 
            // txtSupplier
            // 
            this.txtSupplier.Location = new System.Drawing.Point(192, 160);
            this.txtSupplier.Name = "txtSupplier";
            this.txtSupplier.Size = new System.Drawing.Size(150, 18);
            this.txtSupplier.TabIndex = 9;
            this.txtSupplier.Text = "textBox3";
            // 
            // txtCode
            // 
            this.txtCode.Location = new System.Drawing.Point(192, 256);
            this.txtCode.Name = "txtCode";
            this.txtCode.Size = new System.Drawing.Size(150, 18);
            this.txtCode.TabIndex = 11;
            this.txtCode.Text = "textBox5";
            // 
            // txtWarning
            // 
            this.txtWarning.Location = new System.Drawing.Point(192, 288);
            this.txtWarning.Maximum = new decimal(new int[] {
            365,
            0,
            0,
            0});
            this.txtWarning.Name = "txtWarning";
            this.txtWarning.Size = new System.Drawing.Size(46, 18);
            this.txtWarning.TabIndex = 12;
            // 
            // dtExpiry
            // 
            this.dtExpiry.Location = new System.Drawing.Point(192, 192);
            this.dtExpiry.Name = "dtExpiry";
            this.dtExpiry.Size = new System.Drawing.Size(150, 18);
            this.dtExpiry.TabIndex = 13;
            // 
            // lblExpiryDays
            // 
            this.lblExpiryDays.Location = new System.Drawing.Point(246, 288);
            this.lblExpiryDays.Name = "lblExpiryDays";
            this.lblExpiryDays.Size = new System.Drawing.Size(96, 16);
            this.lblExpiryDays.TabIndex = 14;
            this.lblExpiryDays.Tag = "@DAYS";
            this.lblExpiryDays.Text = "days";
            // 
            // cmdSave
            // 
            this.cmdSave.Location = new System.Drawing.Point(234, 328);
            this.cmdSave.Name = "cmdSave";
            this.cmdSave.Size = new System.Drawing.Size(108, 25);
            this.cmdSave.TabIndex = 15;
            this.cmdSave.Tag = "@SAVE_CHANGES& &S";
            this.cmdSave.Text = "cmdSave";
            // 
            // lblUserCount
            // 
            this.lblUserCount.Location = new System.Drawing.Point(8, 225);
            this.lblUserCount.Name = "lblUserCount";
            this.lblUserCount.Size = new System.Drawing.Size(168, 16);
            this.lblUserCount.TabIndex = 16;
            this.lblUserCount.Tag = "@USER_NO";
            this.lblUserCount.Text = "Number of Users";
            // 
            // txtNumUsers
            // 
            this.txtNumUsers.Location = new System.Drawing.Point(192, 223);
            this.txtNumUsers.Maximum = new decimal(new int[] {
            9999,
            0,
            0,
            0});
            this.txtNumUsers.Name = "txtNumUsers";
            this.txtNumUsers.Size = new System.Drawing.Size(46, 18);
            this.txtNumUsers.TabIndex = 17;
            // 
            // ctlSerialisationEdit
            // 
            this.AutoScrollMinSize = new System.Drawing.Size(349, 350);
            this.Controls.Add(this.txtNumUsers);
            this.Controls.Add(this.lblUserCount);
            this.Controls.Add(this.cmdSave);
            this.Controls.Add(this.lblExpiryDays);
            this.Controls.Add(this.dtExpiry);
            this.Controls.Add(this.txtWarning);
            this.Controls.Add(this.txtCode);
            this.Controls.Add(this.txtSupplier);
            this.Controls.Add(this.txtLicNo);
            this.Controls.Add(this.txtEndUser);
            this.Controls.Add(this.lblExpiryWarning);
            this.Controls.Add(this.lblSerialisationCode);
            this.Controls.Add(this.lblExpiryDate);
            this.Controls.Add(this.lblSoftwareSupplier);
            this.Controls.Add(this.lblLicenceNo);
            this.Controls.Add(this.lblEndUser);
            this.Controls.Add(this.picProductIcon);
            this.Name = "ctlSerialisationEdit";
            this.Size = new System.Drawing.Size(354, 366);
            ((System.ComponentModel.ISupportInitialize)(this.picProductIcon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtWarning)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtNumUsers)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.PictureBox picProductIcon;
        private System.Windows.Forms.Label lblEndUser;
        private System.Windows.Forms.Label lblLicenceNo;
        private System.Windows.Forms.Label lblSoftwareSupplier;
        private System.Windows.Forms.Label lblExpiryDate;
        private System.Windows.Forms.Label lblSerialisationCode;
        private System.Windows.Forms.Label lblExpiryWarning;
        private System.Windows.Forms.Label lblExpiryDays;
        private System.Windows.Forms.Button cmdSave;
        private System.Windows.Forms.TextBox txtEndUser;
        private System.Windows.Forms.TextBox txtLicNo;
        private System.Windows.Forms.TextBox txtSupplier;
        private System.Windows.Forms.TextBox txtCode;
        private System.Windows.Forms.NumericUpDown txtWarning;
        private System.Windows.Forms.DateTimePicker dtExpiry;
        private System.Windows.Forms.Label lblUserCount;
        private System.Windows.Forms.NumericUpDown txtNumUsers;

    }
}
