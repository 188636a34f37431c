/*
 * Stores four user-level properties of a remote user: its ID, description, password and group,
 * each under its own vision.remoteuser key. It exposes them as plain string accessors of an
 * IUserIdentity. The constructor binds one Property per key to the given User through shared
 * static templates. Every getter returns Property.Value and every setter assigns it, so any
 * validation or storage rules belong to Property, not to this class. Password is handled exactly
 * like the other three values.
 */
using System;

using LansaRio.Security.Common;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    class VisionAgoraRemoteUserIdentity : IUserIdentity
    {
        public const string PROP_AGORA_REMOTEUSER_NAME = "vision.remoteuser.userID";
        public static UserPropertyTemplate AgoraRemoteUsernameTemplate = new
                        UserPropertyTemplate(PROP_AGORA_REMOTEUSER_NAME);
        //
        public const string PROP_AGORA_REMOTEUSER_DESC = "vision.remoteuser.desc";
        public static UserPropertyTemplate AgoraRemoteUserDescTemplate = new
                        UserPropertyTemplate(PROP_AGORA_REMOTEUSER_DESC);
        //
        public const string PROP_AGORA_REMOTEUSER_PASSWORD = "vision.remoteuser.password";
        /// <summary>
        /// Template for the password key. This class applies no hashing or masking before the value
        /// reaches Property.
        /// </summary>
        public static UserPropertyTemplate AgoraRemotePasswordTemplate = new
                        UserPropertyTemplate(PROP_AGORA_REMOTEUSER_PASSWORD);
        //
        public const string PROP_AGORA_REMOTEUSER_GROUP = "vision.remoteuser.group";
        /// <summary>
        /// Template for the group key, read and written through Group.
        /// </summary>
        public static UserPropertyTemplate AgoraRemoteGroupTemplate = new
                        UserPropertyTemplate(PROP_AGORA_REMOTEUSER_GROUP);
        //
        private Property _username;
        private Property _userdesc;
        private Property _password;
        private Property _group;
        //
        public VisionAgoraRemoteUserIdentity(User user)
        {
            // All four Property objects are created together, so every accessor works from
            // construction onward for the same User.
            this._username = new Property(user, VisionAgoraRemoteUserIdentity.AgoraRemoteUsernameTemplate);
            this._userdesc = new Property(user, VisionAgoraRemoteUserIdentity.AgoraRemoteUserDescTemplate);
            this._password = new Property(user, VisionAgoraRemoteUserIdentity.AgoraRemotePasswordTemplate);
            this._group = new Property(user, VisionAgoraRemoteUserIdentity.AgoraRemoteGroupTemplate);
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
        public String Password
        {
            get
            {
                return this._password.Value;
            }
            set
            {
                this._password.Value = value;
            }
        }
        //
        public String Group
        {
            get
            {
                return this._group.Value;
            }
            set
            {
                this._group.Value = value;
            }
        }
        //
        internal static void Initialize()
        {
        }
    }
 }
