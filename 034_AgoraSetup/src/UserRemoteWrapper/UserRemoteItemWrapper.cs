/*
 * Exposes a remote user's Password and GroupCode as editable properties through GlobalisedWrapper.
 * The setters write straight into the held item, and the held UserRemote is what the group
 * converter uses to list group codes for RemoteGroup.
 */
namespace  Agora.Setup.UserRemoteWrapper
{
    using System.ComponentModel;
    using Agora.Engine;

    internal class UserRemoteItemWrapper : GlobalisedWrapper
    {
        public csDtoUserRemoteSecItem _remoteUser;
        public UserRemote _remote;

        public UserRemoteItemWrapper(csDtoUserRemoteSecItem remoteUser, UserRemote remoteUserObj)
        {
            _remoteUser = remoteUser;
            _remote = remoteUserObj;
        }

        /// <summary>
        /// Asks property editors to show this value masked.
        /// </summary>
        [PasswordPropertyText(true)]
        public string Password
        {
            get { return _remoteUser.Password; }
            set { _remoteUser.Password = value; }
        }
        
        [TypeConverter(typeof(UserRemoteGroupItemTypeConverter))]
        public string RemoteGroup
        {
            get { return _remoteUser.GroupCode; }
            set { _remoteUser.GroupCode = value; }
        }

    }
}
