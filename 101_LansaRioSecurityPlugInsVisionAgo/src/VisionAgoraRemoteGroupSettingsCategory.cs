/*
 * Declares a group settings category titled "Vision Remote User". It is shown for every group,
 * returns no edit panel and no image, and leaves the group unchanged on Update. Its two
 * SecurityIds come from the same GUID strings used by VisionAgoraGroupSettingsCategory.
 */
using System.Drawing;
using System.Windows.Forms;

using LansaRio.Security.Common;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    internal class VisionAgoraRemoteGroupSettingsCategory : IGroupSettingsCategory
    {
        public static string AGORA_PROFILE_ID = "2B7A772C-9F21-4228-8D17-B8E7EEB6F70C";
        /// <summary>
        /// Built from the string field above it. Static initializers run in textual order, so
        /// moving the string below this line would pass null here.
        /// </summary>
        public static SecurityId AGORA_PROFILE_GUID = new SecurityId(VisionAgoraRemoteGroupSettingsCategory.AGORA_PROFILE_ID);
        public static string AGORA_REMOTEGROUP_ID = "BF16B767-AEC5-4186-9C30-949166D7763C";
        public static SecurityId AGORA_REMOTEGROUP_GUID = new SecurityId(VisionAgoraRemoteGroupSettingsCategory.AGORA_REMOTEGROUP_ID);

        object _panel;
        
        public VisionAgoraRemoteGroupSettingsCategory()
        {
        }

        #region IGroupSettingsCategory Members

        object IGroupSettingsCategory.EditPanel(UserGroup group, IGSModalHostForm hostForm)
        {
            return null;
        }

        bool IGroupSettingsCategory.IsVisibile(UserGroup group)
        {
            return true;
        }

        void IGroupSettingsCategory.Update(UserGroup group)
        {
        }
        #endregion


        #region ISettingsGroup Members

        Image ISettingsGroup.Image
        {
            get { return null; }
        }

        string ISettingsGroup.Name
        {
            get { return "Vision Remote User"; }
            
        }

        #endregion
    }
}
