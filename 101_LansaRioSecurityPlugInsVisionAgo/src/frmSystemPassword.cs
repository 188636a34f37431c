/*
 * A fixed dialog where Enter presses OK and Escape presses Cancel, each closing it with its
 * DialogResult; the caller then reads the masked text through PASS.
 */
using System;
using System.Windows.Forms;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    /// <summary>
    /// Asks for the Agora system password; PASS holds what was typed once the dialog closes.
    /// </summary>
    public class frmSystemPassword : Form
    {
        private Label lblPassword;
        private TextBox txtPassword;
        private Button cmdOK;
        private Button cmdCancel;

        public frmSystemPassword()
        {
            InitializeComponent();
        }

        public string PASS
        {
            get { return this.txtPassword.Text; }
        }

        private void InitializeComponent()
        {
            this.lblPassword = new Label();
            this.txtPassword = new TextBox();
            this.cmdOK = new Button();
            this.cmdCancel = new Button();
            this.SuspendLayout();
            // 
            // lblPassword
            // 
            this.lblPassword.Location = new System.Drawing.Point(12, 15);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(100, 13);
            this.lblPassword.Tag = "@PASSWORD";
            this.lblPassword.Text = "Password";
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(118, 12);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(180, 20);
            this.txtPassword.UseSystemPasswordChar = true;
            // 
            // cmdOK
            // 
            this.cmdOK.DialogResult = DialogResult.OK;
            this.cmdOK.Location = new System.Drawing.Point(142, 44);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.Size = new System.Drawing.Size(75, 23);
            this.cmdOK.Tag = "@OK&";
            this.cmdOK.Text = "OK";
            // 
            // cmdCancel
            // 
            this.cmdCancel.DialogResult = DialogResult.Cancel;
            this.cmdCancel.Location = new System.Drawing.Point(223, 44);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.Size = new System.Drawing.Size(75, 23);
            this.cmdCancel.Tag = "@CANCEL&";
            this.cmdCancel.Text = "Cancel";
            // 
            // frmSystemPassword
            // 
            this.AcceptButton = this.cmdOK;
            this.CancelButton = this.cmdCancel;
            this.ClientSize = new System.Drawing.Size(310, 79);
            this.Controls.Add(this.lblPassword);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmdCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSystemPassword";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Tag = "@PASSWORD";
            this.Text = "System Password";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
