/*
 * Provides the "Vision" user settings tab. EditPanel builds one ucUserEdit on its first call and
 * returns that same panel on later calls. It enables the panel only when the authenticated user
 * belongs to the global user-admin group. Update copies the panel's MappedID into the user's
 * VisionAgoraUserIdentity, but only once the panel reports hasLoaded. A panel whose login or
 * password check failed therefore leaves the stored mapping unchanged.
 */
using System.Drawing;
using System.Windows.Forms;

using LansaRio.Security.Common;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    internal class VisionAgoraUserSettingsCategory : IUserSettingsCategory
    {
        object _panel;
        
        public VisionAgoraUserSettingsCategory()
        {
        }

        #region IUserSettingsCategory Members

        object IUserSettingsCategory.EditPanel(User user, ISecurityService service, IGSModalHostForm hostForm)
        {
            if (this._panel == null)
            {
                this._panel = new ucUserEdit(user, service);
            }
            ((ucUserEdit)this._panel).Enabled = ((Principals<UserGroup>)GlobalUserGroups.Instance.UserGroups)[GlobalUserGroups.USER_ADMIN_GROUP_GUID].Includes(service, service.AuthenticatedCredentials.User);
            return _panel;
        }

        SecurityId IUserSettingsCategory.RequiredUserGroup
        {
            get { return VisionAgoraUserProvider.AGORA_PROFILE_GUID; }
        }

        void IUserSettingsCategory.Update(User user)
        {
            // The cast expects the user's identities to hold a VisionAgoraUserIdentity under that
            // type key.
            VisionAgoraUserIdentity ident = (VisionAgoraUserIdentity)user.Identities[typeof(VisionAgoraUserIdentity)];
            if (this._panel != null && ((ucUserEdit)this._panel).hasLoaded)
            {
                ident.UserName = ((ucUserEdit)this._panel).MappedID;
            }
        }

        #endregion


        #region ISettingsGroup Members

        Image ISettingsGroup.Image
        {
            get { return null; }
        }

        string ISettingsGroup.Name
        {
            get { return "Vision"; }
        }

        #endregion
    }
}
