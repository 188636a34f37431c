namespace AlnoLix.Tree
{
    #region Using
    using System;
    using System.Data;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using AlnoLix.ServerAPI;
    using AlnoLix.ServerAPI.Database;
    #endregion

	/// <summary>
	/// Full history of object type ApplicationPlanningUserPermission.
	/// </summary>
	public class ApplicationPlanningUserPermissionHistory : HistoryBase
	{
		#region "Private objects"
        /// <summary>
        /// These fields stay at Guid.Empty until RefreshMember fills them from a history row.
        /// </summary>
        System.Guid		m_ID;
		System.Guid		m_IDPermission;
		System.Guid		m_IDAuthorizationObject;
		System.Guid		m_IDProjectOrModel;
		#endregion
  
		#region "IMISBase members"

		/// <summary>
		/// Initializes class instance.
		/// </summary>
		internal ApplicationPlanningUserPermissionHistory(DataObjectBase Parent):base(Parent)
		{
		}

		/// <summary>
		/// Refreshes object members data.
		/// </summary>
		internal  override void RefreshMember(DataRow dr)
		{
			// Column names must match the history result set; a missing column makes the DataRow
			// indexer throw.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
		}

		#endregion

        #region "public properties"

        /// <remarks>
        /// <para>
        /// This member is database key unique identifier.
        /// </para>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public System.Guid ID
        {
            get 
            {
                // The first read of any property loads all members, so a plain property read may
                // hit the database.
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_ID;
            }
        }

        /// <remarks>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public System.Guid IDPermission
        {
            get 
            {
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_IDPermission;
            }
        }

        /// <remarks>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public System.Guid IDAuthorizationObject
        {
            get 
            {
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_IDAuthorizationObject;
            }
        }

        /// <remarks>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public System.Guid IDProjectOrModel
        {
            get 
            {
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_IDProjectOrModel;
            }
        }
		#endregion
	}
}
