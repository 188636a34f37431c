using System;
using System.Windows.Forms;

namespace Agora.Setup
{
    /// <summary>
    /// The security view screen as a window around ctlSecurityView.
    /// </summary>
    public class frmSecurityView : Form
    {
        private ctlSecurityView ctlView;

        public frmSecurityView(SecurityViews SecurityViewClass)
        {
            string err = "";
            ctlView = new ctlSecurityView(SecurityViewClass, false, ref err);
            Controls.Add(ctlView);
            ClientSize = new System.Drawing.Size(416, 297);
            if (SecurityViewClass.icon != null) Icon = SecurityViewClass.icon;
            if (err != "") MessageBox.Show(err, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
