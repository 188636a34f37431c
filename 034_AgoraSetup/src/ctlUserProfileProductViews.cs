/*
 * Lists a user profile's product views by code in a checkable Details list that fills its tab. The
 * host passes the views through setData before the control loads, and the Load handler rebuilds
 * the list from them. getData returns the same array it was given.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for ctlUserProfileProductViews.
	/// </summary>
	public partial class ctlUserProfileProductViews : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Null is allowed; populateData then leaves the list empty.
        /// </summary>
        private csDtoUserProfileProductViewsItem[] currentViews;
        private UserProfile oUserProfile;

        public ctlUserProfileProductViews(UserProfile oUserProfile)
        {
            //
            // Required for Windows Form Designer support
            //
            this.oUserProfile = oUserProfile;
            // The column headers exist only after InitializeComponent, so their translated text is
            // set after this call.
            InitializeComponent();

            this.colProductViewCode.Text = oUserProfile.oCulture.TransMesPlus("@CODE");
            this.colProductViewDescription.Text = oUserProfile.oCulture.TransMesPlus("@DESCRIPTION");

            this.Load += new EventHandler(csDtoUserProfileProductViews_Load);
            // Fill the entire context. Tabcontrol
			this.Dock = DockStyle.Fill;
        }

        private void csDtoUserProfileProductViews_Load(object sender, System.EventArgs e)
        {
            this.populateData(this.lvProductViews);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Load -= new EventHandler(csDtoUserProfileProductViews_Load);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

    // interface
        public void setData(csDtoUserProfileProductViewsItem[] views)
        {
            this.currentViews = views;
        }

        /// <summary>
        /// Returns the array reference passed to setData; the list's check boxes are not written
        /// into it.
        /// </summary>
        public csDtoUserProfileProductViewsItem[] getData()
        {
            return(this.currentViews);
        }

        // form support
        private void populateData(ListView lv)
        {
            ListViewItem item;

            // hacky fast way to ensure we don't have stale selected rows
            if (lv.Items.Count > 0)
            {
                lv.EnsureVisible(lv.Items.Count-1);
                lv.EnsureVisible(0);
            }

            // Also removes the blank placeholder items that InitializeComponent adds.
            lv.Items.Clear();
            lv.BeginUpdate(); // stop flickering
            // product views
            if (currentViews != null)
            {
                int tempo;

                // Only each view's Code is shown. The description column stays empty, and the
                // items carry no reference back to their view.
                for(tempo = 0; tempo < currentViews.Length; tempo++)
                {
                    item = new ListViewItem(currentViews[tempo].Code);
                    lv.Items.Add(item);
                }
            }
            lv.EndUpdate();
        }
	}
}
