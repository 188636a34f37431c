/*
 * Presents one user admin record as an editable property-grid object. Username, description and
 * profile code read and write the record directly. Password settings appear as a nested expandable
 * object, and the configuration supplies the profile list for the drop-down.
 */
using System.ComponentModel;
using Agora.Gateway;
using Agora.Engine;


namespace Agora.Setup.UserWrapper
{
	internal class UserItemWrapper : GlobalisedWrapper
	{
		private csDtoUserAdminItem _user;
	
        private UserPasswordWrapper _pass;
		
		public UserConfiguration _config;
		
		/// <summary>
		/// Shown read-only in the grid, though the setter still writes the record's code.
		/// </summary>
		[ReadOnly(true)]
		public string Username
		{
			get
			{
				return _user.Code;
			}
			set
			{
				_user.Code = value;
			}
		}
		
		public string Description
		{
			get 
			{
				return _user.Description;
			}
			set
			{
				_user.Description = value;
			}
		}

        [TypeConverter(typeof(ExpandableObjectConverter))]
        public UserPasswordWrapper Password
        {
            get
            {
                return _pass;
            }
            set
            {
                _pass = value;
            }
        }


        /// <summary>
        /// Edited through a drop-down of profile codes, which the converter reads through _config.
        /// </summary>
        [TypeConverter(typeof(UserProfileTypeConverter))]
        public string Profile
        {
            get
            {
                return _user.Profile.Code;
            }
            set
            {
                _user.Profile.Code = value ; 
            }
        }

        #region 构造函数
        public UserItemWrapper(csDtoUserAdminItem user , UserConfiguration config)
		{
			_user = user;

            _config = config;

            _pass = new UserPasswordWrapper(user.Password);
		}
        #endregion
	}
}
