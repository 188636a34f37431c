/*
 * Lists user profiles and lets them be added, edited or removed through the UserProfile object
 * passed in. Add and Edit both open a frmUserProfileEdit dialog, read the result back only on OK,
 * and save it with updateUserProfile. Any non-empty status message is turned into an exception
 * that ends in a message box. Removal deletes by each selected item's text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Security.AccessControl;
using System.Security.Principal;

using Agora.Setup;
using Agora.Setup.ProfileWrapper;
using Agora.Gateway;
using Agora.Engine;
using Agora.Setup.GlobalisedProperty.Common;
using System.Management;



namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmUserProfile.
	/// </summary>
	public partial class frmUserProfile : System.Windows.Forms.Form
	{
      
        /// <summary>
        /// Subscribes to profileListChanged before InitializeComponent; Dispose unsubscribes, so
        /// the shared UserProfile object keeps no reference to this form. The icon also comes from
        /// that object.
        /// </summary>
        public frmUserProfile(UserProfile userProfile, bool IsRunningWithMONO)
		{
			oUserProfile = userProfile;
            this.IsRunningWithMONO = IsRunningWithMONO;
            oUserProfile.profileListChanged += new ProfileListEventHandler(userProfile_profileListChanged);
			this.Load += new EventHandler(frmUserProfile_Load);
			InitializeComponent();
			this.Icon = oUserProfile.icon;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				this.Load -= new EventHandler(frmUserProfile_Load);
				oUserProfile.profileListChanged -= new ProfileListEventHandler(userProfile_profileListChanged);
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void frmUserProfile_Load(object sender, EventArgs e)
		{

		}

		private void cmdProfileRemove_Click(object sender, EventArgs e)
		{
			string retStatMsg = "";
			try
			{
				if (lvUserList.SelectedItems.Count < 1)
					return;

				// Stops at the first profile whose delete returns a status message; profiles
				// deleted before it stay deleted.
				for (int i=0;i < lvUserList.SelectedItems.Count;i++)
				{
					oUserProfile.deleteUserProfile(lvUserList.SelectedItems[i].Text, ref retStatMsg);
					
					if (retStatMsg != "")
					{
						throw new Exception(retStatMsg);
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Delete Profile Error");
			}
		}

		private void cmdProfileAdd_Click(object sender, EventArgs e)
		{
			string retStatMsg = "";
			frmUserProfileEdit frmProfileEdit = null;
			try
			{
				// A blank profile item seeds the editor, which is flagged as new through setIsNew.
				Agora.Engine.csDtoUserProfileItem userProfile = new Agora.Engine.csDtoUserProfileItem();

				frmProfileEdit = new frmUserProfileEdit(IsRunningWithMONO);
				frmProfileEdit.setUserProfilesObject(oUserProfile);
				frmProfileEdit.setIsNew(true);
				frmProfileEdit.setUserProfile(userProfile);
				
				if (frmProfileEdit.ShowDialog() == DialogResult.OK)
				{
					userProfile = frmProfileEdit.getUserProfile(ref retStatMsg);

					if (retStatMsg != "")
					{
						throw new Exception(retStatMsg);
					}

					oUserProfile.updateUserProfile(userProfile, ref retStatMsg);

					// handle error
					if (retStatMsg != "")
					{
						throw new Exception(retStatMsg);
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Delete Profile Error");
			}
			finally
			{
				// Disposed in finally so the dialog is released whether it was cancelled, saved or
				// failed.
				if (frmProfileEdit != null)
					frmProfileEdit.Dispose();
			}
		}

		private void cmdProfileEdit_Click(object sender, EventArgs e)
		{
			string retStatMsg = "";
			frmUserProfileEdit frmProfileEdit = null;
			try
			{
				// Editing needs exactly one selection; zero or several selections do nothing.
				if (lvUserList.SelectedItems.Count != 1)
					return;
				
				csDtoUserProfileItem profile = oUserProfile.getProfile(lvUserList.SelectedItems[0].Text, ref retStatMsg);

				// A null profile ends the click silently, and any status message from getProfile
				// is not shown.
				if (profile == null)
					return;

				frmProfileEdit = new frmUserProfileEdit(IsRunningWithMONO);
				frmProfileEdit.setUserProfilesObject(oUserProfile);
				frmProfileEdit.setUserProfile(profile);
				if (frmProfileEdit.ShowDialog() == DialogResult.OK)
				{
					profile = frmProfileEdit.getUserProfile(ref retStatMsg);
					
					if (retStatMsg != "")
					{
						throw new Exception(retStatMsg);
					}

					oUserProfile.updateUserProfile(profile, ref retStatMsg);
					
					if (retStatMsg != "")
					{
						throw new Exception(retStatMsg);
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Delete Profile Error");
			}
			finally
			{
				if (frmProfileEdit != null)
					frmProfileEdit.Dispose();
			}
		}

		private void cmdClose_Click(object sender, EventArgs e)
		{
			// Dispose follows Close so the form is released at once, which also runs the
			// unsubscription in Dispose.
			this.Close();
			this.Dispose();
		}

		private void userProfile_profileListChanged(object sender)
		{
		}

	}
}
