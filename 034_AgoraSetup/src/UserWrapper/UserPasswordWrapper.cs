/*
 * Presents a user's password record as a nested property-grid object. Each property reads and
 * writes the matching field of the wrapped record directly, so edits land in that record, with no
 * copy or checking in this class.
 */
using System;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup.UserWrapper
{
    public class UserPasswordWrapper : GlobalisedWrapper 
    {
        private csDtoUserAdminPassword _pass;
        
		
        public string Password
        {
            get {  return _pass.Password; }
            set { _pass.Password = value; }
        }
        
        public int ExpiresAfterDays
        {
            get
            {
                return _pass.ExpiresAfterDays;
            }
            set
            {
                _pass.ExpiresAfterDays = value;
            }
        }
        
        /// <summary>
        /// Maps to the record's ForceChange field under a different name.
        /// </summary>
        public bool ForceChangeOnLogon
        {
            get
            {
                return _pass.ForceChange;
            }
            set
            {
                _pass.ForceChange = value;
            }
        }
        
        public bool IsComplex
        {
            get
            {
                return _pass.IsComplex;
            }
            set 
            {
                _pass.IsComplex = value;
            }
        }
        
        public bool IsMandatory
        {
            get
            {
                return _pass.IsMandatory;
            }
            set
            {
                _pass.IsMandatory = value;
            }
        }
        
        /// <summary>
        /// Typed as short, so only values from -32768 to 32767 can be held.
        /// </summary>
        public short MinimumLength
        {
            get
            {
                return _pass.MinLength;
            }
            set
            {
                _pass.MinLength = value;
            }
        }
        
        public DateTime ExpiryDate
        {
            get { return _pass.ExpiryDate; }
            set { _pass.ExpiryDate = value; }
        }

        #region 构造函数
        /// <summary>
        /// Keeps the given record by reference; the wrapper has no state of its own beyond it.
        /// </summary>
        public UserPasswordWrapper(csDtoUserAdminPassword pass)
        {
            _pass = pass;
        }
        #endregion
    }
}
