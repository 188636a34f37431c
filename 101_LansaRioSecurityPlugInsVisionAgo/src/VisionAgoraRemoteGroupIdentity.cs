/*
 * Works like VisionAgoraGroupIdentity, but for remote groups. UserName and UserDesc pass straight
 * through to Property objects bound to a User with the templates for vision.remotegroup.ID and
 * vision.remotegroup.desc. Each instance creates its own pair of Property objects, while the
 * templates are shared static fields.
 */
using System;

using LansaRio.Security.Common;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    class VisionAgoraRemoteGroupIdentity : IUserIdentity
    {
        public const string PROP_AGORA_REMOTEGROUP_NAME = "vision.remotegroup.ID";
        /// <summary>
        /// Template for the vision.remotegroup.ID key, backing UserName.
        /// </summary>
        public static GroupPropertyTemplate AgoraUsernameTemplate = new
                        GroupPropertyTemplate(PROP_AGORA_REMOTEGROUP_NAME);
        //
        public const string PROP_AGORA_REMOTEGROUP_DESC = "vision.remotegroup.desc";
        /// <summary>
        /// Template for the vision.remotegroup.desc key, backing UserDesc.
        /// </summary>
        public static GroupPropertyTemplate AgoraUserIdTemplate = new
                        GroupPropertyTemplate(PROP_AGORA_REMOTEGROUP_DESC);
        //
        private Property _username;
        private Property _userdesc;
        //
        public VisionAgoraRemoteGroupIdentity(User user)
        {
            // The properties are created here, so the User passed in fixes whose values the
            // accessors touch for the life of this identity.
            this._username = new Property(user, VisionAgoraRemoteGroupIdentity.AgoraUsernameTemplate);
            this._userdesc = new Property(user, VisionAgoraRemoteGroupIdentity.AgoraUserIdTemplate);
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
        public String UserDesc
        {
            get
            {
                return this._userdesc.Value;
            }
            set
            {
                this._userdesc.Value = value;
            }
        }
        //
        internal static void Initialize()
        {
        }
    }
 }
