/*
 * Holds one time-stamped snapshot of a link between a role and an authorization object as three
 * Guid values. RefreshMember copies them from a data row, and each property getter first calls
 * GetMembers while Loaded is false, so reading any property can trigger loading before the field
 * is returned.
 */
namespace AlnoLix.Tree
{
    using System;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System.Data;

	/// <summary>
    /// Class that represents part of given object ProjectRoleAuthorizationObject in the time
    /// It presents state of given object on the base of time stamp
	/// </summary>
    public class ProjectRoleAuthorizationObjectHistory : HistoryBase
    {
        #region Private Fields

        /// <summary>
        /// These Guid fields stay Guid.Empty until RefreshMember runs, since Guid is a value type.
        /// </summary>
        private System.Guid m_ID;
        private System.Guid m_IDRole;
        private System.Guid m_IDAuthorizationObject;

        #endregion Private Fields

        #region Constructors

        internal ProjectRoleAuthorizationObjectHistory(DataObjectBase Parent) : base(Parent)
		{
		}

        #endregion Constructors

        #region Implementation of DataObjectBase

        /// <summary>
        /// Columns are read by name, so the row must contain ID, IDRole and IDAuthorizationObject;
        /// a missing column makes the DataRow indexer throw.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
        }

        #endregion Implementation of DataObjectBase

        #region Public Properties
        public System.Guid ID 
        {
            // Loading happens on the first read, not at construction; once Loaded is true the
            // field is returned directly.
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        public System.Guid IDRole 
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDRole;
            }
        }
        public System.Guid IDAuthorizationObject 
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDAuthorizationObject;
            }
        }

        #endregion Public Properties
    }
}
