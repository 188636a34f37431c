/*
 * Holds one history row of a setting keyed by folder report, user and setting id. Each property
 * getter calls GetMembers when Loaded is false and then returns its field, and RefreshMember fills
 * those fields from a DataRow.
 */
using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ReportingBookUserSettingHistory : HistoryBase
	{
		#region Constants
		#endregion
		
		#region public Fields
		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDAuthorizationUser;
		private Guid m_IDSetting;
		private String m_Value;
		#endregion
		
		internal ReportingBookUserSettingHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// ID, IDFolderReport and IDSetting are converted with no DBNull check, while
		/// IDAuthorizationUser and Value handle DBNull explicitly.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
		    m_ID = DWConvertion.ToGuid(dr["ID"]);
		    m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
            if (!(dr["IDAuthorizationUser"] is DBNull))
            {
                m_IDAuthorizationUser = DWConvertion.ToGuid(dr["IDAuthorizationUser"]);
            }
            else
            {
                // A null user column becomes Guid.Empty, so callers cannot tell a null column from
                // a stored empty Guid.
                m_IDAuthorizationUser = Guid.Empty;
            }
	        m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
            if (!(dr["Value"] is DBNull))
            {
                // The direct cast needs the column to hold a string; any other type throws
                // InvalidCastException.
                m_Value = (String)dr["Value"];
            }
            else
            {
                m_Value = null;
            }
        }

		public Guid ID
		{
			get
			{
                // Every getter loads on first read in this same way.
                if (!Loaded) GetMembers();
                return m_ID;
			}
		}

		public Guid IDFolderReport
		{
			get
			{
                if (!Loaded) GetMembers();
                return m_IDFolderReport;
			}
		}

		public Guid IDAuthorizationUser
		{
			get
			{
                if (!Loaded) GetMembers();
                return m_IDAuthorizationUser;
			}
		}

		public Guid IDSetting
		{
			get
			{
                if (!Loaded) GetMembers();
                return m_IDSetting;
			}
		}

		public String Value
		{
			get
			{
                if (!Loaded) GetMembers();
                return m_Value;
			}
		}
	}
}
