/*
 * Maps a security User to one Vision user code, kept in the user property vision.user.userID.
 * VisionAgoraUserSettingsCategory.Update writes it from ucUserEdit.MappedID, and ucUserEdit reads
 * it on load to preselect that code in its drop-down.
 */
using System;

using LansaRio.Security.Common;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    public class VisionAgoraUserIdentity : IUserIdentity
    {
        public const string PROP_AGORA_USER_NAME = "vision.user.userID";
        public static UserPropertyTemplate AgoraUsernameTemplate = new
                        UserPropertyTemplate(PROP_AGORA_USER_NAME);
        //
        private Property _username;
        //
        public VisionAgoraUserIdentity(User user)
        {
            this._username = new Property(user, VisionAgoraUserIdentity.AgoraUsernameTemplate);
        }
        //
        public String UserName
        {
            get
            {
                return this._username.Value;
            }
            set
            {
                this._username.Value = value;
            }
        }
        //
        internal static void Initialize()
        {
        }
    }
 }
