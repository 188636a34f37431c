/*
 * Edits one user, new or existing, in a dialog. A list on the left offers three pages, and a panel
 * on the right holds the control for the selected page. The form keeps one csDtoUserAdminItem.
 * setUserDetails loads an existing user and switches the form to edit mode, so it must be called
 * before the form is shown; otherwise Load builds a new user from the "Guest" profile. On every
 * selection change, and on OK, the page in the panel writes its values back into that item and is
 * disposed, and then the next page is built from the item. This way, edits survive page switches.
 * OK sends the item to addUser or setUserDetails and hides the form with DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Agora.Engine;

namespace Agora.Setup
{
    public partial class frmUserConfigurationEditUserEvo1 : Form
    {
        /// <summary>
        /// Cleared only by setUserDetails. It decides whether Load builds a blank user and whether
        /// OK adds or updates.
        /// </summary>
        private bool isNew = true;
        private csDtoUserAdminItem userDetails;
        private UserConfiguration oConfiguration;

        /// <summary>
        /// When true, translation through oCulture is skipped and fixed English text is used
        /// instead.
        /// </summary>
        private bool IsRunningWithMONO;

        public frmUserConfigurationEditUserEvo1(UserConfiguration oUserConfig, bool IsRunningWithMONO)
        {
            oConfiguration = oUserConfig;

            InitializeComponent();

            this.Icon = oConfiguration.icon;
            this.IsRunningWithMONO = IsRunningWithMONO;
            // Load is wired here rather than in the designer, and Dispose unhooks it.
            this.Load += new EventHandler(this.frmUserConfigurationEditUser_Load);
            lvUserConfigSelection.SelectedIndexChanged += new EventHandler(this.lvUserConfigSelection_SelectedIndexChanged);

        }
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Load -= new EventHandler(this.frmUserConfigurationEditUser_Load);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void frmUserConfigurationEditUser_Load(object sender, EventArgs e)
        {
            string sErrorMsg = "";
            // The order of these three items must match cases 0, 1 and 2 in the selection handler.
            lvUserConfigSelection.Items.Clear();
            ListViewItem selItem = new ListViewItem("User Details");
            lvUserConfigSelection.Items.Add(selItem);
            selItem = new ListViewItem("Integrated Security");
            lvUserConfigSelection.Items.Add(selItem);
            selItem = new ListViewItem("User Mapping");
            lvUserConfigSelection.Items.Add(selItem);

            Cursor.Current = Cursors.WaitCursor;
            // For a new user, the profile and product mappings start from "Guest", and integrated
            // security starts as an empty array rather than null.
            if (isNew == true)
            {
                
                userDetails = new csDtoUserAdminItem();
                userDetails.Password = new csDtoUserAdminPassword();
                userDetails.Profile = new csDtoUserAdminProfile();
                userDetails.Profile = oConfiguration.getUserAdminProfileItem("Guest", ref sErrorMsg);
                userDetails.IntegratedSecurity = new csDtoUserAdminIntegratedSecurity();
                userDetails.IntegratedSecurity.Item = new csDtoUserAdminIntegratedSecurityItem[0];
                userDetails.ProductMapping = oConfiguration.getUserMappingListProfile("Guest",ref sErrorMsg);
            }
            // Selecting the first item raises SelectedIndexChanged, which puts the User Details
            // page into the panel.
            lvUserConfigSelection.Items[0].Selected = true;

            Cursor.Current = Cursors.Default;
        }


        public void setUserDetails(csDtoUserAdminItem user)
        {
            string sErrorMsg = "";


            userDetails = user;

            // Reloads the mappings for this user code and profile, replacing whatever mappings the
            // passed item carried.
            userDetails.ProductMapping = oConfiguration.getUserMappingList(userDetails.Code, userDetails.Profile.Code, ref sErrorMsg);

            isNew = false;
        }

        /// <summary>
        /// Returns the same instance the pages wrote into, so it reflects every harvested edit.
        /// </summary>
        public csDtoUserAdminItem getUserDetails()
        {
            return userDetails;
        }


        /// <summary>
        /// if no user specific product mappings available, default to using mappings associated with the profile.
        /// </summary>
        private void mergeProductMappings(string profileCode)
        {
            string sErrorMsg = "";
            // Gets the default mappings of the given profile, so that a profile change on the
            // details page flows into the mappings.
            csDtoUserAdminProductMapping Item = oConfiguration.getUserMappingListProfile(profileCode, ref sErrorMsg);

            if (userDetails.ProductMapping.Item != null)
            {
                for (int i = 0; i < userDetails.ProductMapping.Item.Length; i++)
                {
                    // Only entries marked as coming from the profile are replaced, and they are
                    // matched by position. For example, with a user list of [Profile, User], entry
                    // 0 takes the details of profile entry 0, and entry 1 keeps its user-specific
                    // details. The two arrays are therefore expected to line up index by index.
                    if (userDetails.ProductMapping.Item[i].Details.Source == LS_USER_PRODUCT_MAPPING_SOURCE.LS_USER_PRODUCT_MAPPING_SOURCE_PROFILE)
                    {
                        userDetails.ProductMapping.Item[i].Details = Item.Item[i].Details;
                    }
                }
            }
        }

        #region selection display


        private void lvUserConfigSelection_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                Control.ControlCollection c = panel1.Controls;
                Control ctlTemp = null;

                // First stage: copy data out of whatever page is in the panel, then remove and
                // dispose it.
                for (int t = 0; t < panel1.Controls.Count; t++)
                {
                    ctlTemp = panel1.Controls[t];

                    // Pages are recognised by their full type name, so moving or renaming a page
                    // class stops its data from being saved here.
                    switch (ctlTemp.GetType().FullName)
                    {
                        case "Agora.Setup.ctlUserConfigurationDefault":
                            userDetails.Code = ((ctlUserConfigurationDefault)ctlTemp).getUserName();
                            userDetails.Description = ((ctlUserConfigurationDefault)ctlTemp).getUserDesc();
                            userDetails.Password = ((ctlUserConfigurationDefault)ctlTemp).getPassword();
                            userDetails.Profile = ((ctlUserConfigurationDefault)ctlTemp).getUserProfile();
                            mergeProductMappings(userDetails.Profile.Code);

                            panel1.Controls.Remove(ctlTemp);
                            ctlTemp.Dispose();
                            break;

                        case "Agora.Setup.ctlUserConfigurationSecurity":
                            userDetails.IntegratedSecurity = ((ctlUserConfigurationSecurity)ctlTemp).getData();
                            panel1.Controls.Remove(ctlTemp);
                            ctlTemp.Dispose();
                            break;

                        case "Agora.Setup.ctlUserConfigurationMapping":
                            userDetails.ProductMapping = ((ctlUserConfigurationMapping)ctlTemp).getData();
                            panel1.Controls.Remove(ctlTemp);
                            ctlTemp.Dispose();
                            break;
                    }
                }
                
                // A selection change can arrive with nothing selected, for example during
                // deselection. In that case the old page is saved and removed and no new page is
                // added.
                if (lvUserConfigSelection.SelectedIndices.Count > 0)
                {
                    switch (lvUserConfigSelection.SelectedIndices[0])
                    {
                        case 0:
                            ctlTemp = new ctlUserConfigurationDefault(oConfiguration, IsRunningWithMONO, isNew);
                            ((ctlUserConfigurationDefault)ctlTemp).setData(userDetails);
                            // Setting the minimum scroll size to the page's size lets panel1
                            // scroll when the page is larger than the visible area.
                            panel1.AutoScrollMinSize = ctlTemp.Size;
                            panel1.Controls.Add(ctlTemp);
                            break;
                        case 1:
                            ctlTemp = new ctlUserConfigurationSecurity(oConfiguration, IsRunningWithMONO, isNew);
                            ((ctlUserConfigurationSecurity)ctlTemp).setData(userDetails);
                            panel1.AutoScrollMinSize = ctlTemp.Size;
                            panel1.Controls.Add(ctlTemp);
                            break;
                        case 2:
                            ctlTemp = new ctlUserConfigurationMapping(oConfiguration, IsRunningWithMONO, isNew);
                            ((ctlUserConfigurationMapping)ctlTemp).setData(userDetails);
                            panel1.AutoScrollMinSize = ctlTemp.Size;
                            panel1.Controls.Add(ctlTemp);
                            break;
                    }

                    cmdOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                    cmdCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                    panel1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;


                }
                if (IsRunningWithMONO == false)
                {
                    // Translates the controls now in the panel into the current language; this is
                    // skipped under Mono.
                    oConfiguration.oCulture.TransWindowsControls(ref c, oConfiguration.oCulture.Language);
                }
            }
            catch (Exception ex)
            {
                // Failures from harvesting or building pages are shown to the user instead of
                // propagating out of the event.
                MessageBox.Show(ex.Message, "User Detail View Error");
            }

        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            string sErrorMsg = "";
            try
            {
                Control ctlTemp = null;
                // Same harvest as in the selection handler, so values typed into the visible page
                // are saved before sending.
                for (int t = 0; t < panel1.Controls.Count; t++)
                {
                    ctlTemp = panel1.Controls[t];

                    switch (ctlTemp.GetType().FullName)
                    {
                        case "Agora.Setup.ctlUserConfigurationDefault":
                            userDetails.Code = ((ctlUserConfigurationDefault)ctlTemp).getUserName();
                            userDetails.Description = ((ctlUserConfigurationDefault)ctlTemp).getUserDesc();
                            userDetails.Password = ((ctlUserConfigurationDefault)ctlTemp).getPassword();
                            userDetails.Profile = ((ctlUserConfigurationDefault)ctlTemp).getUserProfile();
                            mergeProductMappings(userDetails.Profile.Code);

                            panel1.Controls.Remove(ctlTemp);
                            ctlTemp.Dispose();
                            break;

                        case "Agora.Setup.ctlUserConfigurationSecurity":
                            userDetails.IntegratedSecurity = ((ctlUserConfigurationSecurity)ctlTemp).getData();
                            panel1.Controls.Remove(ctlTemp);
                            ctlTemp.Dispose();
                            break;

                        case "Agora.Setup.ctlUserConfigurationMapping":
                            userDetails.ProductMapping = ((ctlUserConfigurationMapping)ctlTemp).getData();
                            panel1.Controls.Remove(ctlTemp);
                            ctlTemp.Dispose();
                            break;
                    }
                }

                if (isNew == true)
                {
                    // The user ID is required only when adding. Under Mono, the message is fixed
                    // English instead of a TransMes lookup.
                    if (userDetails.Code == "")
                    {
                        if (IsRunningWithMONO == true)
                        {
                            throw (new Exception("User ID required"));
                        }
                        else
                        {
                            throw (new Exception(oConfiguration.oCulture.TransMes("@REQUIRED%", "@USERID", "", "", "", "")));
                        }
                    }
                    oConfiguration.addUser(userDetails, ref sErrorMsg);
                    if (sErrorMsg != "")
                    {
                        throw (new Exception(sErrorMsg));
                    }
                }
                else
                {                   
                        oConfiguration.setUserDetails(userDetails, ref sErrorMsg);
                        if (sErrorMsg != "")
                        {
                            throw (new Exception(sErrorMsg));
                        }
                    
                }
                DialogResult = DialogResult.OK;
                // The form hides instead of closing, so the caller still holds it and can read
                // getUserDetails.
                this.Hide();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Unable to Add/Edit User");
                // Toggling the selection raises SelectedIndexChanged again, which rebuilds the
                // User Details page from userDetails, because the harvest above left the panel
                // empty.
                lvUserConfigSelection.Items[0].Selected = false;
                lvUserConfigSelection.Items[0].Selected = true;
            }
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            // Nothing is sent to the engine, although edits already harvested on page switches
            // remain in userDetails.
            DialogResult = DialogResult.Cancel;
            this.Hide();
        }

        #endregion
    }
}
