/*
 * Edits one product's user mapping for a user profile: a security flag, the mapped user ID and
 * name, and two extra attributes. The host calls setData with the mapping and the product before
 * the control loads. Load copies the mapping into the controls, and getData copies the controls
 * back into the same mapping object and returns it. The lookup button fills the ID and name from a
 * list of users fetched for the product.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
    /// <summary>
    /// Summary description for ctlUserProfileProductUserMapping.
    /// </summary>
    public partial class ctlUserProfileProductUserMapping : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Must be set through setData before Load and before getData, because both dereference it.
        /// </summary>
        private csDtoUserProfileProductMappingItem currentMapping;
        private UserProfile oUserProfile;
        /// <summary>
        /// Product key passed to getProductUserLists when the lookup dialog is filled.
        /// </summary>
        private string product;

        public ctlUserProfileProductUserMapping(UserProfile oUserProfile)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Fill the entire context. Tabcontrol
            this.Dock = DockStyle.Fill;
            this.oUserProfile = oUserProfile;

            this.Load += new EventHandler(ctlUserProfileProductUserMapping_Load);
            this.cmdMappedUserAssist.Click += new EventHandler(cmdMappedUserAssist_Click);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // make sure we remove any event associations
                this.Load -= new EventHandler(ctlUserProfileProductUserMapping_Load);
                this.cmdMappedUserAssist.Click -= new EventHandler(cmdMappedUserAssist_Click);

                if(components != null) { components.Dispose(); }
            }
            base.Dispose(disposing);
        }

        // interface
        private void ctlUserProfileProductUserMapping_Load(object sender, System.EventArgs e)
        {
            this.populateData();
        }

        public void setData(csDtoUserProfileProductMappingItem mapping, string product)
        {
            this.currentMapping = mapping;
            this.product = product;
        }

        public csDtoUserProfileProductMappingItem getData()
        {
            // Overwrites every field the control shows with the current text, including fields the
            // user left unchanged.
            currentMapping.AdditionalOther = txtMappedUserOther.Text;
            currentMapping.AdditionalPassword = txtMappedUserPassword.Text;
            currentMapping.UserCode = txtMappedUserID.Text;
            currentMapping.UserName = txtMappedUserName.Text;
            currentMapping.SecurityEnabled = chkUserSecurityEnabled.Checked;
            return(currentMapping);
        }

        // form support
        private void populateData()
        {
            chkUserSecurityEnabled.Checked = currentMapping.SecurityEnabled;
            txtMappedUserID.Text = currentMapping.UserCode;
            txtMappedUserName.Text = currentMapping.UserName;
            txtMappedUserOther.Text = currentMapping.AdditionalOther;
            txtMappedUserPassword.Text = currentMapping.AdditionalPassword;
        }

        private void cmdMappedUserAssist_Click(object sender, System.EventArgs e)
        {
            string[] users;
            string[] names;
            string def;

            users = null;
            names = null;
            def = "";

            frmUserProfileUserMappingLookup frmupl = new frmUserProfileUserMappingLookup(oUserProfile.oCulture);
            frmupl.setSelected(txtMappedUserID.Text); // nominated user
            // load users
            oUserProfile.getProductUserLists(this.product, ref users, ref names, ref def);
            frmupl.Icon = oUserProfile.icon;
            // TransWindowsForm takes a ref Form, and a ref argument must be a variable of exactly
            // that type, which is why this local is needed.
            System.Windows.Forms.Form f = frmupl;
            oUserProfile.oCulture.TransWindowsForm(ref f);
            // users and names start as null and are filled through the ref arguments of
            // getProductUserLists before they are handed to the dialog.
            frmupl.setUserList(users, names);
            // The text boxes change only when the user confirms; any other result leaves them as
            // they were.
            if(frmupl.ShowDialog() == DialogResult.OK)
            {
                txtMappedUserID.Text = frmupl.getUser();
                txtMappedUserName.Text = frmupl.getName();
            }
            // A form shown with ShowDialog is not disposed when it closes, so it is released here.
            frmupl.Dispose();
        }
    }
}
