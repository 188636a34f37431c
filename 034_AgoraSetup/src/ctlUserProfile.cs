using System;
using System.Windows.Forms;

namespace Agora.Setup
{
    /// <summary>
    /// The user profile screen as a control for the setup panels: it hosts the frmUserProfile
    /// screen, which holds the profile list and its commands.
    /// </summary>
    public class ctlUserProfile : UserControl
    {
        private frmUserProfile frmInner;

        public ctlUserProfile(UserProfile userProfile, bool IsRunningWithMONO)
        {
            frmInner = new frmUserProfile(userProfile, IsRunningWithMONO);
            SetupHost.embed(this, frmInner);
        }

        // the code of the profile selected in the list, "" when none is selected
        public string getSelectedProfileCode()
        {
            ListView lv = SetupHost.findList(frmInner);
            if (lv == null || lv.SelectedItems.Count == 0) return "";
            return lv.SelectedItems[0].Text;
        }
    }
}
