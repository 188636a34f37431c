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
	/// Full history of object type ApplicationPlanning.
	/// </summary>
	public class ApplicationPlanningHistory : HistoryBase
	{
		#region "Private objects"
        /// <summary>
        /// These fields stay empty until RefreshMember runs on first property access.
        /// </summary>
        System.Guid		m_ID;
		System.Guid		m_IDProject;
		string		m_Name;
		string		m_Description = null;
		#endregion
  
		#region "IMISBase members"

		/// <summary>
		/// Initializes class instance.
		/// </summary>
		internal ApplicationPlanningHistory(DataObjectBase Parent):base(Parent)
		{
		}

		/// <summary>
		/// Refreshes object members data.
		/// </summary>
		internal  override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			// Name is cast directly, so a DBNull Name throws InvalidCastException; only
			// Description may be null.
			m_Name = (string) dr["Name"];
			if (!(dr["Description"] is DBNull))
				m_Description = (string) dr["Description"];
			else
				m_Description = null;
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
                // Each getter loads all members on first use, so reading one property may query
                // the database.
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
        public System.Guid IDProject
        {
            get 
            {
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_IDProject;
            }
        }

        /// <remarks>
        /// <para>
        /// This member is marked as important.
        /// </para>
        /// </remarks>
        public string Name
        {
            get 
            {
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_Name;
            }
        }

        /// <remarks>
        /// <para>
        /// This member is not important.
        /// </para>
        /// </remarks>
        public string Description
        {
            get 
            {
                if (!Loaded)
                {
                    GetMembers ();
                }
                return m_Description;
            }
        }
		#endregion
	}
}
