/*
 * Lets a user's per-product login mappings be edited: a list with one row per product, a Source
 * choice between the user's profile and values given by hand, and fields for the mapped user ID,
 * name, other value, password and security flag. The caller passes a user to setData before the
 * control loads. Load then fills the list from that user's mapping array. Selecting a row copies
 * its item into the form, and each form edit is written straight back into the same array item,
 * after which the row is redrawn. getData returns that edited array.
 */
using System;
using Agora.Common.UI.Controls;
using Agora.CommonUI;
using Agora.Engine;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Agora.Setup
{
    /// <summary>
    /// Keeps the mapping array in oMapping and reads and writes it by the ListView's selected
    /// index. This relies on list row i always showing oMapping.Item[i], which populateData() sets
    /// up by adding one row per item in array order.
    /// </summary>
    public class ctlUserConfigurationMapping : System.Windows.Forms.UserControl
    {
        private System.Windows.Forms.ListView lvUserMapping;
        private System.Windows.Forms.ColumnHeader colProduct;
        private System.Windows.Forms.ColumnHeader colSource;
        private System.Windows.Forms.ColumnHeader colUserID;
        private System.Windows.Forms.ColumnHeader colUserName;
        private System.Windows.Forms.ColumnHeader colSecurity;
        private System.Windows.Forms.ColumnHeader colOther;
        private System.Windows.Forms.GroupBox grpUserMapping;
        private System.Windows.Forms.Button cmdMappedUserAssist;
        private System.Windows.Forms.TextBox txtMappedUserName;
        private System.Windows.Forms.Label lblMappedUserName;
        private System.Windows.Forms.TextBox txtMappedUserID;
        private System.Windows.Forms.Label lblMappedUserID;
        private System.Windows.Forms.CheckBox chkUserSecurityEnabled;
        private System.Windows.Forms.RadioButton optSpecified;
        private System.Windows.Forms.RadioButton optProfile;
        private System.Windows.Forms.GroupBox grpUserMappingAttributes;
        private System.Windows.Forms.TextBox txtMappedUserPassword;
        private System.Windows.Forms.Label lblMappedUserPassword;
        private System.Windows.Forms.TextBox txtMappedUserOther;
        private System.Windows.Forms.Label lblMappedUserOther;
        private System.Windows.Forms.GroupBox gpSource;
        private System.Windows.Forms.GroupBox gpMapping;
        /// <summary>
        /// Mapping array shared by the list, the form handlers and getData. It is the same object
        /// as oUser.ProductMapping, so edits here also show on the user passed to setData.
        /// </summary>
        private csDtoUserAdminProductMapping oMapping;
        /// <summary>
        /// User passed to setData. Its Profile.Code is used to reload profile defaults when a row
        /// is switched back to the profile source.
        /// </summary>
        private csDtoUserAdminItem oUser;
        private UserConfiguration oUserConfig;
        private bool isNew;
        private bool IsRunningWithMONO = false;
        /// <summary>
        /// Display texts for the Source and Security columns. They are filled in Load, either with
        /// fixed English words under Mono or through the culture translator.
        /// </summary>
        private string langProfile = "";
        private string langSpecified = "";
        private string langYes = "";
        private string langNo = "";


        //// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Stores the configuration and the Mono flag, wires every event handler, sets the column
        /// headers and sets anchors so the controls widen with the parent. Data is not loaded here:
        /// setData must be called before the control's Load event, because Load reads oMapping.
        /// </summary>
        public ctlUserConfigurationMapping(UserConfiguration oUserConfig, bool IsRunningWithMONO, bool isNew)
        {
            InitializeComponent();

            this.isNew = isNew;
            this.IsRunningWithMONO = IsRunningWithMONO;
            this.oUserConfig = oUserConfig;

            // Runs while the list still holds the designer's placeholder rows, so the scroll
            // workaround has items to scroll to.
            if (this.IsRunningWithMONO) { MONODataList_PreProccess(this.lvUserMapping); }

            this.Load += new System.EventHandler(this.ctlUserConfigurationMapping_Load);
            this.lvUserMapping.SelectedIndexChanged += new System.EventHandler(this.lvUserMapping_SelectedIndexChanged);
            this.lvUserMapping.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lvUserMapping_MouseDown);

            this.optProfile.CheckedChanged += new System.EventHandler(this.optProfile_CheckedChanged);
            this.optSpecified.CheckedChanged += new System.EventHandler(this.optSpecified_CheckedChanged);

            this.chkUserSecurityEnabled.CheckedChanged += new System.EventHandler(this.chkUserSecurityEnabled_CheckedChanged);
            this.txtMappedUserID.TextChanged += new System.EventHandler(this.txtMappedUserID_TextChanged);
            this.txtMappedUserName.TextChanged += new System.EventHandler(this.txtMappedUserName_TextChanged);
            this.txtMappedUserOther.TextChanged += new System.EventHandler(this.txtMappedUserOther_TextChanged);
            this.txtMappedUserPassword.TextChanged += new System.EventHandler(this.txtMappedUserPassword_TextChanged);
            this.cmdMappedUserAssist.Click += new System.EventHandler(this.cmdMappedUserAssist_Click);

            // Under Mono the headers get fixed English text and the culture translator is not
            // called. Otherwise each header is looked up by its message key.
            if (this.IsRunningWithMONO)
            {
                this.colProduct.Text   = "Product";
                this.colOther.Text     = "Other";
                this.colSecurity.Text  = "Security Enabled";
                this.colSource.Text    = "Source";
                this.colUserID.Text    = "User ID";
                this.colUserName.Text  = "User Name";
            }
            else
            {
                this.colProduct.Text = oUserConfig.oCulture.TransMesPlus("@PRODUCT");
                this.colOther.Text = oUserConfig.oCulture.TransMesPlus("@OTHER");
                this.colSecurity.Text = oUserConfig.oCulture.TransMesPlus("@SEC_ENABLED");
                this.colSource.Text = oUserConfig.oCulture.TransMesPlus("@SOURCE");
                this.colUserID.Text = oUserConfig.oCulture.TransMesPlus("@USERID");
                this.colUserName.Text = oUserConfig.oCulture.TransMesPlus("@USER_NAME");
            }

            // Dynamic resizing of controls
            this.lvUserMapping.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));

            // Anchoring on Top, Left and Right lets these controls stretch sideways as the docked
            // control is resized, while keeping their vertical position.
            this.gpSource.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));
            this.txtMappedUserID.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));
            this.txtMappedUserName.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));
            this.txtMappedUserOther.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));
            this.txtMappedUserPassword.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));
            // The lookup button is anchored only to Top and Right, so it stays at the right edge
            // as the ID box beside it widens.
            this.cmdMappedUserAssist.Anchor = ((AnchorStyles.Top|AnchorStyles.Right));
            this.grpUserMapping.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));
            this.grpUserMappingAttributes.Anchor = ((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
            this.chkUserSecurityEnabled.Anchor = ((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
            this.gpMapping.Anchor = ((AnchorStyles.Top|AnchorStyles.Left|AnchorStyles.Right));

            // Fill docking makes the control take the whole client area of its parent, which is
            // what drives the anchored resizing above.
            this.Dock = DockStyle.Fill;

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Removes the same handlers the constructor added before the base class disposes the
            // controls.
            if( disposing )
            {
                this.Load -= new System.EventHandler(this.ctlUserConfigurationMapping_Load);
                this.lvUserMapping.SelectedIndexChanged -= new System.EventHandler(this.lvUserMapping_SelectedIndexChanged);
                this.lvUserMapping.MouseDown -= new System.Windows.Forms.MouseEventHandler(this.lvUserMapping_MouseDown);

                this.optProfile.CheckedChanged -= new System.EventHandler(this.optProfile_CheckedChanged);
                this.optSpecified.CheckedChanged -= new System.EventHandler(this.optSpecified_CheckedChanged);

                this.chkUserSecurityEnabled.CheckedChanged -= new System.EventHandler(this.chkUserSecurityEnabled_CheckedChanged);
                this.txtMappedUserID.TextChanged -= new System.EventHandler(this.txtMappedUserID_TextChanged);
                this.txtMappedUserName.TextChanged -= new System.EventHandler(this.txtMappedUserName_TextChanged);
                this.txtMappedUserOther.TextChanged -= new System.EventHandler(this.txtMappedUserOther_TextChanged);
                this.txtMappedUserPassword.TextChanged -= new System.EventHandler(this.txtMappedUserPassword_TextChanged);

                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region basic

        /// <summary>
        /// Sets the column display words first, because populateData copies them into the Source
        /// and Security cells of every row.
        /// </summary>
        private void ctlUserConfigurationMapping_Load(object sender, System.EventArgs e)
        {
            if (this.IsRunningWithMONO)
            {
                this.langProfile = "Profile";
                this.langSpecified = "Specify";
                this.langYes = "Yes";
                this.langNo = "No";
            }
            else
            {
                this.langProfile = oUserConfig.oCulture.TransMesPlus("@PROFILE");
                this.langSpecified = oUserConfig.oCulture.TransMesPlus("@SPECIFIED");
                this.langYes = oUserConfig.oCulture.TransMesPlus("@YES");
                this.langNo = oUserConfig.oCulture.TransMesPlus("@NO");
            }
            this.populateData();
        }

        #endregion
        #region data bind

        /// <summary>
        /// Loads mapping data for the user, and must be called before the control loads. If the
        /// user has no items yet, the whole list is fetched from the configuration by user code and
        /// profile code. Otherwise the user's own Specified items are kept and only Profile-sourced
        /// items are refreshed.
        /// </summary>
        public void setData(csDtoUserAdminItem user)
        {
            string strReturn = "";
            // The strReturn values filled in by the configuration calls are not examined here.
            if (user.ProductMapping.Item == null)
            {
                user.ProductMapping = oUserConfig.getUserMappingList(user.Code, user.Profile.Code, ref strReturn);
            }
            else
            {
                // Refresh profile-sourced entries from the profile defaults
                csDtoUserAdminProductMapping oMappingProfile = oUserConfig.getUserMappingListProfile(user.Profile.Code, ref strReturn);
                // Replaces by position, so the profile list must have at least as many items as
                // the user's list, in the same product order. For example, if item 2 is
                // Profile-sourced, it becomes profile item 2.
                for (int i = 0; i < user.ProductMapping.Item.Length; i++)
                {
                    if (user.ProductMapping.Item[i].Details.Source == LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE)
                    {
                        user.ProductMapping.Item[i] = oMappingProfile.Item[i];
                    }

                }
            
            }
            // Keeps the user and aliases its mapping array, so later edits change the user's data
            // directly.
            oUser = user;
            oMapping = user.ProductMapping;
        }

        /// <summary>
        /// Writes the current form values into the selected item once more and returns the whole
        /// array. When nothing is selected, the array is returned unchanged; it already holds the
        /// edits made through the handlers.
        /// </summary>
        public csDtoUserAdminProductMapping getData()
        {
            // Source is taken from the radio buttons. Any radio state other than Profile counts as
            // Specified.
            if (this.lvUserMapping.SelectedItems.Count > 0)
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                if (this.optProfile.Checked)
                {
                    oMap1.Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE;
                }
                else
                {
                    oMap1.Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.SPECIFIED;
                }
                oMap1.Details.UserID = this.txtMappedUserID.Text;
                oMap1.Details.UserDescription = this.txtMappedUserName.Text;
                oMap1.Details.AdditionalOther = this.txtMappedUserOther.Text;
                oMap1.Details.AdditionalPassword = this.txtMappedUserPassword.Text;
                oMap1.Details.SecurityEnabled = this.chkUserSecurityEnabled.Checked;
            }
            return oMapping;
        }

        #endregion
        #region list binding

        /// <summary>
        /// Rebuilds the list, one row per mapping item, in array order. This keeps row index and
        /// array index equal, which every handler depends on. BeginUpdate and EndUpdate stop the
        /// list from repainting once per added row.
        /// </summary>
        private void populateData()
        {
            if (oMapping.Item != null)
            {
                // Clears the designer's placeholder rows and any earlier rows before the real ones
                // are added.
                lvUserMapping.Items.Clear();
                this.lvUserMapping.BeginUpdate();

                for (int i = 0; i < oMapping.Item.Length; i++)
                {
                    string ProductCode = oMapping.Item[i].Code;
                    string ProductName = oMapping.Item[i].Description;
                    bool SourceProfile = (oMapping.Item[i].Details.Source == LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE);
                    string UserID = oMapping.Item[i].Details.UserID;
                    string UserDescription = oMapping.Item[i].Details.UserDescription;
                    bool SecurityOn = oMapping.Item[i].Details.SecurityEnabled;
                    string AdditionalOther = oMapping.Item[i].Details.AdditionalOther;

                    // Cell order must match the columns (Product, Source, User ID, User Name,
                    // Security, Other), because populateData(int) writes cells 1 to 5 by position.
                    System.Windows.Forms.ListViewItem lvItem = new System.Windows.Forms.ListViewItem(ProductName);
                    if (SourceProfile)
                    {
                        lvItem.SubItems.Add(langProfile);
                    }
                    else
                    {
                        lvItem.SubItems.Add(this.langSpecified);
                    }
                    lvItem.SubItems.Add(UserID);
                    lvItem.SubItems.Add(UserDescription);
                    if (SecurityOn)
                    {
                        lvItem.SubItems.Add(this.langYes);
                    }
                    else
                    {
                        lvItem.SubItems.Add(this.langNo);
                    }
                    lvItem.SubItems.Add(AdditionalOther);

                    // Items whose product is not enabled are drawn in grey. populateSelectionData
                    // also blanks and locks the form for such items.
                    if (!oMapping.Item[i].Enabled)
                    {
                        lvItem.ForeColor = System.Drawing.Color.Gray;
                    }

                    lvUserMapping.Items.Add(lvItem);
                }

                this.lvUserMapping.EndUpdate();
            }
        }

        /// <summary>
        /// Redraws one existing row from its array item, without rebuilding the list. selectedIndex
        /// must be valid for both oMapping.Item and the list rows. Cells 1 to 5 are Source, User
        /// ID, User Name, Security and Other.
        /// </summary>
        private void populateData(int selectedIndex)
        {
            string ProductCode = oMapping.Item[selectedIndex].Code;
            string ProductName = oMapping.Item[selectedIndex].Description;
            bool SourceProfile = (oMapping.Item[selectedIndex].Details.Source == LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE);
            string UserID = oMapping.Item[selectedIndex].Details.UserID;
            string UserDescription = oMapping.Item[selectedIndex].Details.UserDescription;
            bool SecurityOn = oMapping.Item[selectedIndex].Details.SecurityEnabled;
            string AdditionalOther = oMapping.Item[selectedIndex].Details.AdditionalOther;

            // Updates the existing row object in place, so the selection on it is kept.
            System.Windows.Forms.ListViewItem lvItem = lvUserMapping.Items[selectedIndex];
            if (SourceProfile)
            {
                lvItem.SubItems[1].Text = langProfile;
            }
            else
            {
                lvItem.SubItems[1].Text = this.langSpecified;
            }
            lvItem.SubItems[2].Text = UserID;
            lvItem.SubItems[3].Text = UserDescription;
            if (SecurityOn)
            {
                lvItem.SubItems[4].Text = this.langYes;
            }
            else
            {
                lvItem.SubItems[4].Text = this.langNo;
            }
            lvItem.SubItems[5].Text = AdditionalOther;
            if (!oMapping.Item[selectedIndex].Enabled)
            {
                lvItem.ForeColor = System.Drawing.Color.Gray;
            }

        }

        /// <summary>
        /// Copies the selected item into the form and sets which controls can be edited, then
        /// redraws that row. Every edit handler calls this after it changes the item, so the form
        /// and the row stay in line with the data.
        /// </summary>
        private void populateSelectionData()
        {
            if (lvUserMapping.SelectedItems.Count > 0)
            {
                // Populate form to match product mapping list selection
                csDtoUserAdminProductMappingItem oEditMapping = oMapping.Item[lvUserMapping.SelectedIndices[0]];
                // A disabled product cannot be edited at all: every input and both radios are
                // locked, and the text fields are cleared.
                if (!oEditMapping.Enabled)
                {
                    // Disable groups
                    this.txtMappedUserID.Enabled = false;
                    this.txtMappedUserName.Enabled = false;
                    this.txtMappedUserOther.Enabled = false;
                    this.txtMappedUserPassword.Enabled = false;
                    this.chkUserSecurityEnabled.Enabled = false;
                    this.optProfile.Enabled = false;
                    this.optSpecified.Enabled = false;

                    // Empty
                    this.txtMappedUserID.Text ="";
                    this.txtMappedUserName.Text = "";
                    this.txtMappedUserOther.Text = "";
                    this.txtMappedUserPassword.Text = "";
                    this.chkUserSecurityEnabled.Checked = false;
                    
                }
                else
                {
                    // For an enabled product the Source radios are always usable. The detail
                    // fields can be edited only when Source is Specified, so Profile values are
                    // shown but are read-only.
                    bool SourceProfile = (oEditMapping.Details.Source == LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE);

                    this.optProfile.Enabled = true;
                    this.optSpecified.Enabled = true;
                    // Check source
                    if (SourceProfile)
                    {
                        optProfile.Checked = true;
                    }
                    else
                    {
                        optSpecified.Checked = true;
                    }

                    // For example, a Profile item gives Enabled = false on all five inputs, and a
                    // Specified item gives Enabled = true.
                    this.txtMappedUserID.Enabled = !SourceProfile;
                    this.txtMappedUserName.Enabled = !SourceProfile;
                    this.txtMappedUserOther.Enabled = !SourceProfile;
                    this.txtMappedUserPassword.Enabled = !SourceProfile;
                    this.chkUserSecurityEnabled.Enabled = !SourceProfile;

                    // Populate details
                    this.txtMappedUserID.Text = oEditMapping.Details.UserID;
                    this.txtMappedUserName.Text = oEditMapping.Details.UserDescription;
                    this.txtMappedUserOther.Text = oEditMapping.Details.AdditionalOther;
                    this.txtMappedUserPassword.Text = oEditMapping.Details.AdditionalPassword;
                    this.chkUserSecurityEnabled.Checked = oEditMapping.Details.SecurityEnabled;


                }
                // Redraws the row so the list reflects the values just shown in the form.
                populateData(lvUserMapping.SelectedIndices[0]);
            }
        }

        #endregion
        #region controls

        private void lvUserMapping_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            populateSelectionData();
        }

        /// <summary>
        /// Commits the form values to the currently selected item when the list is clicked.
        /// Mouse-down comes before the selection moves, so the edits go to the row that is being
        /// left.
        /// </summary>
        private void lvUserMapping_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (lvUserMapping.SelectedItems.Count > 0)
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                if (this.optProfile.Checked)
                {
                    oMap1.Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE;
                }
                else
                {
                    oMap1.Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.SPECIFIED;
                }
                oMap1.Details.UserID = this.txtMappedUserID.Text;
                oMap1.Details.UserDescription = this.txtMappedUserName.Text;
                oMap1.Details.AdditionalOther = this.txtMappedUserOther.Text;
                oMap1.Details.AdditionalPassword = this.txtMappedUserPassword.Text;
                oMap1.Details.SecurityEnabled = this.chkUserSecurityEnabled.Checked;
            }
        }

        /// <summary>
        /// CheckedChanged fires both when a radio is checked and when it is unchecked, so the test
        /// on Checked makes this run only when Profile becomes the choice.
        /// </summary>
        private void optProfile_CheckedChanged(object sender, System.EventArgs e)
        {
            string strReturn = "";
            if ((lvUserMapping.SelectedItems.Count > 0) && (optProfile.Checked))
            {

                // Reloads the profile defaults and replaces the selected item with the profile
                // item at the same index, dropping any values that were typed in. Source is then
                // set to Profile again, and the form refresh locks the detail fields.
                csDtoUserAdminProductMapping oMappingUsers = oUserConfig.getUserMappingListProfile(oUser.Profile.Code, ref strReturn);
                oMapping.Item[lvUserMapping.SelectedIndices[0]] = oMappingUsers.Item[lvUserMapping.SelectedIndices[0]];
                oMapping.Item[lvUserMapping.SelectedIndices[0]].Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.PROFILE;

                populateSelectionData();
            }
        }

        /// <summary>
        /// Switching to Specified keeps the item's current values and only changes its Source. The
        /// refresh then unlocks the detail fields so they can be edited.
        /// </summary>
        private void optSpecified_CheckedChanged(object sender, System.EventArgs e)
        {
            if ((lvUserMapping.SelectedItems.Count > 0) && (optSpecified.Checked))
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                oMap1.Details.Source = LS_USER_PRODUCT_MAPPING_SOURCE.SPECIFIED;

                // Repopulate form controls
                populateSelectionData();
            }
        }

        /// <summary>
        /// Writes the checkbox state into the selected item, then refreshes the form and row so the
        /// Security column shows the localized yes or no word.
        /// </summary>
        private void chkUserSecurityEnabled_CheckedChanged(object sender, System.EventArgs e)
        {
            if ((lvUserMapping.SelectedItems.Count > 0))
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                oMap1.Details.SecurityEnabled = this.chkUserSecurityEnabled.Checked;

                // Repopulate form controls
                populateSelectionData();
            }
        }

        /// <summary>
        /// This and the three text handlers below write their field into the selected item on every
        /// change, then refresh the form and the row. The item always holds the latest typed value,
        /// even before getData runs.
        /// </summary>
        private void txtMappedUserID_TextChanged(object sender, System.EventArgs e)
        {
            if ((lvUserMapping.SelectedItems.Count > 0))
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                oMap1.Details.UserID = this.txtMappedUserID.Text;
                // Repopulate form controls
                populateSelectionData();
            }
        }

        private void txtMappedUserName_TextChanged(object sender, System.EventArgs e)
        {
            if ((lvUserMapping.SelectedItems.Count > 0))
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                oMap1.Details.UserDescription = this.txtMappedUserName.Text;

                // Repopulate form controls
                populateSelectionData();
            }
        }

        private void txtMappedUserOther_TextChanged(object sender, System.EventArgs e)
        {
            if ((lvUserMapping.SelectedItems.Count > 0))
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                oMap1.Details.AdditionalOther = this.txtMappedUserOther.Text;

                // Repopulate form controls
                populateSelectionData();
            }
        }

        private void txtMappedUserPassword_TextChanged(object sender, System.EventArgs e)
        {
            if ((lvUserMapping.SelectedItems.Count > 0))
            {
                csDtoUserAdminProductMappingItem oMap1 = oMapping.Item[this.lvUserMapping.SelectedIndices[0]];
                oMap1.Details.AdditionalPassword = this.txtMappedUserPassword.Text;

                // Repopulate form controls
                populateSelectionData();
            }
        }

        /// <summary>
        /// Opens a lookup of the users known for the selected product and puts the chosen ID and
        /// name into the form. Nothing happens when no row is selected.
        /// </summary>
        private void cmdMappedUserAssist_Click(object sender, System.EventArgs e)
        {
            string[] outUserName = null;
            string[] outUserDesc = null;
            string strRet = "";
            if (this.lvUserMapping.SelectedItems.Count > 0)
            {
                string productCode = oMapping.Item[lvUserMapping.SelectedIndices[0]].Code;
                frmUserProfileUserMappingLookup oLookup = new frmUserProfileUserMappingLookup(oUserConfig.oCulture);
                // Pre-selects the ID that is already typed, so the dialog opens on the current
                // mapping.
                oLookup.setSelected(this.txtMappedUserID.Text);

                oUserConfig.getProductUserLists(productCode, ref outUserName, ref outUserDesc, ref strRet);
                System.Windows.Forms.Form f = oLookup;
                // Translates the dialog's texts through the culture before it is shown. It is
                // passed as a Form variable because the method takes a Form by reference.
                oUserConfig.oCulture.TransWindowsForm(ref f);
                oLookup.setUserList(outUserName, outUserDesc);
                // On OK, setting the two text boxes raises their TextChanged handlers, which store
                // the ID and name in the selected mapping item. On cancel, nothing changes.
                if (oLookup.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    this.txtMappedUserID.Text = oLookup.getUser();
                    this.txtMappedUserName.Text = oLookup.getName();
                }
                oLookup.Dispose();
            }
        }

        #endregion

		#region Component Designer generated code
		//// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem2 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem3 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem4 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem5 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem6 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem7 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem8 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem9 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem10 = new System.Windows.Forms.ListViewItem("Product");
            System.Windows.Forms.ListViewItem listViewItem11 = new System.Windows.Forms.ListViewItem("product");
            this.lvUserMapping = new System.Windows.Forms.ListView();
            this.colProduct = new System.Windows.Forms.ColumnHeader();
            this.colSource = new System.Windows.Forms.ColumnHeader();
            this.colUserID = new System.Windows.Forms.ColumnHeader();
            this.colUserName = new System.Windows.Forms.ColumnHeader();
            this.colSecurity = new System.Windows.Forms.ColumnHeader();
            this.colOther = new System.Windows.Forms.ColumnHeader();
            this.grpUserMapping = new System.Windows.Forms.GroupBox();
            this.cmdMappedUserAssist = new System.Windows.Forms.Button();
            this.txtMappedUserName = new System.Windows.Forms.TextBox();
            this.lblMappedUserName = new System.Windows.Forms.Label();
            this.txtMappedUserID = new System.Windows.Forms.TextBox();
            this.lblMappedUserID = new System.Windows.Forms.Label();
            this.chkUserSecurityEnabled = new System.Windows.Forms.CheckBox();
            this.gpSource = new System.Windows.Forms.GroupBox();
            this.optSpecified = new System.Windows.Forms.RadioButton();
            this.optProfile = new System.Windows.Forms.RadioButton();
            this.grpUserMappingAttributes = new System.Windows.Forms.GroupBox();
            this.txtMappedUserPassword = new System.Windows.Forms.TextBox();
            this.lblMappedUserPassword = new System.Windows.Forms.Label();
            this.txtMappedUserOther = new System.Windows.Forms.TextBox();
            this.lblMappedUserOther = new System.Windows.Forms.Label();
            this.gpMapping = new System.Windows.Forms.GroupBox();
            this.grpUserMapping.SuspendLayout();
            this.gpSource.SuspendLayout();
            this.grpUserMappingAttributes.SuspendLayout();
            this.gpMapping.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvUserMapping
            // 
            this.lvUserMapping.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colProduct,
            this.colSource,
            this.colUserID,
            this.colUserName,
            this.colSecurity,
            this.colOther});
            this.lvUserMapping.HideSelection = false;
            this.lvUserMapping.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1,
            listViewItem2,
            listViewItem3,
            listViewItem4,
            listViewItem5,
            listViewItem6,
            listViewItem7,
            listViewItem8,
            listViewItem9,
            listViewItem10,
            listViewItem11});
            this.lvUserMapping.Location = new System.Drawing.Point(8, 16);
            this.lvUserMapping.Name = "lvUserMapping";
            this.lvUserMapping.Size = new System.Drawing.Size(295, 141);
            this.lvUserMapping.TabIndex = 0;
            this.lvUserMapping.UseCompatibleStateImageBehavior = false;
            this.lvUserMapping.View = System.Windows.Forms.View.Details;
            // 
            // colProduct
            // 
            this.colProduct.Text = "Product";
            this.colProduct.Width = 112;
            // 
            // colSource
            // 
            this.colSource.Text = "Source";
            this.colSource.Width = 68;
            // 
            // colUserID
            // 
            this.colUserID.Text = "User ID";
            this.colUserID.Width = 75;
            // 
            // colUserName
            // 
            this.colUserName.Text = "User Name";
            this.colUserName.Width = 99;
            // 
            // colSecurity
            // 
            this.colSecurity.Text = "Security";
            // 
            // colOther
            // 
            this.colOther.Text = "Other";
            // 
            // grpUserMapping
            // 
            this.grpUserMapping.Controls.Add(this.cmdMappedUserAssist);
            this.grpUserMapping.Controls.Add(this.txtMappedUserName);
            this.grpUserMapping.Controls.Add(this.lblMappedUserName);
            this.grpUserMapping.Controls.Add(this.txtMappedUserID);
            this.grpUserMapping.Controls.Add(this.lblMappedUserID);
            this.grpUserMapping.Location = new System.Drawing.Point(8, 48);
            this.grpUserMapping.Name = "grpUserMapping";
            this.grpUserMapping.Size = new System.Drawing.Size(277, 72);
            this.grpUserMapping.TabIndex = 4;
            this.grpUserMapping.TabStop = false;
            this.grpUserMapping.Tag = "@USER_MAPPING";
            this.grpUserMapping.Text = "User Mapping";
            // 
            // cmdMappedUserAssist
            // 
            this.cmdMappedUserAssist.Location = new System.Drawing.Point(245, 16);
            this.cmdMappedUserAssist.Name = "cmdMappedUserAssist";
            this.cmdMappedUserAssist.Size = new System.Drawing.Size(24, 24);
            this.cmdMappedUserAssist.TabIndex = 4;
            this.cmdMappedUserAssist.Text = "...";
            // 
            // txtMappedUserName
            // 
            this.txtMappedUserName.Location = new System.Drawing.Point(112, 48);
            this.txtMappedUserName.Name = "txtMappedUserName";
            this.txtMappedUserName.Size = new System.Drawing.Size(157, 18);
            this.txtMappedUserName.TabIndex = 3;
            // 
            // lblMappedUserName
            // 
            this.lblMappedUserName.Location = new System.Drawing.Point(8, 48);
            this.lblMappedUserName.Name = "lblMappedUserName";
            this.lblMappedUserName.Size = new System.Drawing.Size(88, 16);
            this.lblMappedUserName.TabIndex = 2;
            this.lblMappedUserName.Tag = "@USER_NAME";
            this.lblMappedUserName.Text = "User Name";
            // 
            // txtMappedUserID
            // 
            this.txtMappedUserID.Location = new System.Drawing.Point(112, 16);
            this.txtMappedUserID.Name = "txtMappedUserID";
            this.txtMappedUserID.Size = new System.Drawing.Size(125, 18);
            this.txtMappedUserID.TabIndex = 1;
            // 
            // lblMappedUserID
            // 
            this.lblMappedUserID.Location = new System.Drawing.Point(8, 23);
            this.lblMappedUserID.Name = "lblMappedUserID";
            this.lblMappedUserID.Size = new System.Drawing.Size(88, 16);
            this.lblMappedUserID.TabIndex = 0;
            this.lblMappedUserID.Tag = "@USERID";
            this.lblMappedUserID.Text = "User ID";
            // 
            // chkUserSecurityEnabled
            // 
            this.chkUserSecurityEnabled.Location = new System.Drawing.Point(16, 24);
            this.chkUserSecurityEnabled.Name = "chkUserSecurityEnabled";
            this.chkUserSecurityEnabled.Size = new System.Drawing.Size(197, 16);
            this.chkUserSecurityEnabled.TabIndex = 3;
            this.chkUserSecurityEnabled.Tag = "@USER_SECURITY";
            this.chkUserSecurityEnabled.Text = "User Security";
            // 
            // gpSource
            // 
            this.gpSource.Controls.Add(this.optSpecified);
            this.gpSource.Controls.Add(this.optProfile);
            this.gpSource.Location = new System.Drawing.Point(8, 162);
            this.gpSource.Name = "gpSource";
            this.gpSource.Size = new System.Drawing.Size(295, 67);
            this.gpSource.TabIndex = 5;
            this.gpSource.TabStop = false;
            this.gpSource.Text = "Source";
            // 
            // optSpecified
            // 
            this.optSpecified.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.optSpecified.Location = new System.Drawing.Point(8, 40);
            this.optSpecified.Name = "optSpecified";
            this.optSpecified.Size = new System.Drawing.Size(271, 16);
            this.optSpecified.TabIndex = 4;
            this.optSpecified.Text = "Specified";
            // 
            // optProfile
            // 
            this.optProfile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.optProfile.Location = new System.Drawing.Point(8, 16);
            this.optProfile.Name = "optProfile";
            this.optProfile.Size = new System.Drawing.Size(271, 16);
            this.optProfile.TabIndex = 3;
            this.optProfile.Text = "User Profile";
            // 
            // grpUserMappingAttributes
            // 
            this.grpUserMappingAttributes.Controls.Add(this.txtMappedUserPassword);
            this.grpUserMappingAttributes.Controls.Add(this.lblMappedUserPassword);
            this.grpUserMappingAttributes.Controls.Add(this.txtMappedUserOther);
            this.grpUserMappingAttributes.Controls.Add(this.lblMappedUserOther);
            this.grpUserMappingAttributes.Location = new System.Drawing.Point(8, 128);
            this.grpUserMappingAttributes.Name = "grpUserMappingAttributes";
            this.grpUserMappingAttributes.Size = new System.Drawing.Size(277, 76);
            this.grpUserMappingAttributes.TabIndex = 6;
            this.grpUserMappingAttributes.TabStop = false;
            this.grpUserMappingAttributes.Tag = "@ATTRIBUTE";
            this.grpUserMappingAttributes.Text = "Attributes";
            // 
            // txtMappedUserPassword
            // 
            this.txtMappedUserPassword.Location = new System.Drawing.Point(112, 48);
            this.txtMappedUserPassword.Name = "txtMappedUserPassword";
            this.txtMappedUserPassword.Size = new System.Drawing.Size(157, 18);
            this.txtMappedUserPassword.TabIndex = 7;
            // 
            // lblMappedUserPassword
            // 
            this.lblMappedUserPassword.Location = new System.Drawing.Point(8, 48);
            this.lblMappedUserPassword.Name = "lblMappedUserPassword";
            this.lblMappedUserPassword.Size = new System.Drawing.Size(88, 16);
            this.lblMappedUserPassword.TabIndex = 6;
            this.lblMappedUserPassword.Tag = "@PASSWORD";
            this.lblMappedUserPassword.Text = "Password";
            // 
            // txtMappedUserOther
            // 
            this.txtMappedUserOther.Location = new System.Drawing.Point(112, 16);
            this.txtMappedUserOther.Name = "txtMappedUserOther";
            this.txtMappedUserOther.Size = new System.Drawing.Size(157, 18);
            this.txtMappedUserOther.TabIndex = 5;
            // 
            // lblMappedUserOther
            // 
            this.lblMappedUserOther.Location = new System.Drawing.Point(8, 24);
            this.lblMappedUserOther.Name = "lblMappedUserOther";
            this.lblMappedUserOther.Size = new System.Drawing.Size(88, 16);
            this.lblMappedUserOther.TabIndex = 4;
            this.lblMappedUserOther.Tag = "@OTHER";
            this.lblMappedUserOther.Text = "Other";
            // 
            // gpMapping
            // 
            this.gpMapping.Controls.Add(this.grpUserMapping);
            this.gpMapping.Controls.Add(this.grpUserMappingAttributes);
            this.gpMapping.Controls.Add(this.chkUserSecurityEnabled);
            this.gpMapping.Location = new System.Drawing.Point(8, 236);
            this.gpMapping.Name = "gpMapping";
            this.gpMapping.Size = new System.Drawing.Size(293, 213);
            this.gpMapping.TabIndex = 7;
            this.gpMapping.TabStop = false;
            this.gpMapping.Text = "User Mapping";
            // 
            // ctlUserConfigurationMapping
            // 
            this.AutoScroll = true;
            this.Controls.Add(this.gpMapping);
            this.Controls.Add(this.gpSource);
            this.Controls.Add(this.lvUserMapping);
            this.Name = "ctlUserConfigurationMapping";
            this.Size = new System.Drawing.Size(315, 461);
            this.grpUserMapping.ResumeLayout(false);
            this.grpUserMapping.PerformLayout();
            this.gpSource.ResumeLayout(false);
            this.grpUserMappingAttributes.ResumeLayout(false);
            this.grpUserMappingAttributes.PerformLayout();
            this.gpMapping.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

        /// <summary>
        /// Scrolls to the last row and back to the first so the Mono list view draws all of its
        /// columns. The calls sit between BeginUpdate and EndUpdate, and any exception is shown to
        /// the user in a message box instead of being thrown.
        /// </summary>
        private void MONODataList_PreProccess(ListView lv)
        {
            // This is to workaround a problem with the MONO implementation of 
            // listviews, whereby it doesn't initially display all of the available
            // columns.
            try
            {
                lv.BeginUpdate();
                // Needs at least one row: with an empty list the index would be -1, and the
                // resulting exception is caught below.
                lv.EnsureVisible(lv.Items.Count - 1);
                lv.EnsureVisible(0);
                lv.EndUpdate();
            }
            catch (System.Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }
    }
}
