using System;
using System.Windows.Forms;

namespace Agora.Setup
{
    /// <summary>
    /// The user configuration screen as a control for the setup panels: it hosts the
    /// frmUserConfiguration screen, which holds the user list and its commands.
    /// </summary>
    public class ctlUserConfiguration : UserControl
    {
        private frmUserConfiguration frmInner;

        public ctlUserConfiguration(UserConfiguration ConfigurationClass, bool IsRunningWithMONO)
        {
            frmInner = new frmUserConfiguration(ConfigurationClass, IsRunningWithMONO);
            SetupHost.embed(this, frmInner);
        }

        // the code of the user selected in the list, "" when none is selected
        public string getSelectedUserCode()
        {
            ListView lv = SetupHost.findList(frmInner);
            if (lv == null || lv.SelectedItems.Count == 0) return "";
            Agora.Engine.csDtoUserAdminItem user = lv.SelectedItems[0].Tag as Agora.Engine.csDtoUserAdminItem;
            return user != null ? user.Code : lv.SelectedItems[0].Text;
        }
    }

    /// <summary>
    /// Shared by the setup controls that show a setup form inside a panel.
    /// </summary>
    internal static class SetupHost
    {
        internal static void embed(UserControl host, Form frm)
        {
            frm.TopLevel = false;
            frm.FormBorderStyle = FormBorderStyle.None;
            frm.Dock = DockStyle.Fill;
            host.Dock = DockStyle.Fill;
            host.Controls.Add(frm);
            frm.Show();
        }

        internal static ListView findList(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                if (c is ListView) return (ListView)c;
                ListView lv = findList(c);
                if (lv != null) return lv;
            }
            return null;
        }
    }
}
