using System;
using System.Collections;
using System.Windows.Forms;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// The tables of a product that a profile may use: a checked table is accessible, an
    /// unchecked one is suppressed for the profile.
    /// </summary>
    public class ctlUserProfileProductAccessTables : UserControl
    {
        private UserProfile oUserProfile;
        private csDtoTableItem[] tableList;
        private CheckedListBox lstTables = new CheckedListBox();

        public ctlUserProfileProductAccessTables(UserProfile oUserProfile)
        {
            this.oUserProfile = oUserProfile;
            lstTables.CheckOnClick = true;
            lstTables.Dock = DockStyle.Fill;
            Controls.Add(lstTables);
            Dock = DockStyle.Fill;
        }

        public void setData(csDtoTableItem[] tables, csDtoUserProfileProductTableAccessItem[] suppressed)
        {
            tableList = tables ?? new csDtoTableItem[0];
            lstTables.Items.Clear();
            foreach (csDtoTableItem table in tableList)
            {
                bool isSuppressed = false;
                if (suppressed != null)
                    foreach (csDtoUserProfileProductTableAccessItem s in suppressed)
                        if (s != null && s.CodeInternal == table.CodeInternal) isSuppressed = true;
                lstTables.Items.Add(table.CodeEndUser != "" ? table.CodeEndUser : table.CodeInternal, !isSuppressed);
            }
        }

        // the suppressed tables, null when every table is accessible
        public csDtoUserProfileProductTableAccessItem[] getData()
        {
            ArrayList list = new ArrayList();
            for (int i = 0; i < tableList.Length; i++)
            {
                if (lstTables.GetItemChecked(i)) continue;
                csDtoUserProfileProductTableAccessItem item = new csDtoUserProfileProductTableAccessItem();
                item.CodeInternal = tableList[i].CodeInternal;
                item.CodeUser = tableList[i].CodeEndUser;
                list.Add(item);
            }
            if (list.Count == 0) return null;
            return (csDtoUserProfileProductTableAccessItem[])list.ToArray(typeof(csDtoUserProfileProductTableAccessItem));
        }
    }
}
