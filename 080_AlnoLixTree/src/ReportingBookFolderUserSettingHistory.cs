/*
 * Holds one history record of a user-specific setting on a reporting book folder. RefreshMember
 * copies the record's columns from a DataRow into private fields. Each property getter calls
 * GetMembers while Loaded is false and then returns its field.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree 
{
	public class ReportingBookFolderUserSettingHistory : HistoryBase
	{
		#region Constructor
		internal ReportingBookFolderUserSettingHistory(DataObjectBase Parent) : base(Parent) {}
		#endregion

		#region Members

		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDAuthorizationUser;
		private Guid m_IDSetting;
		private string m_Value;
		#endregion

		#region HistoryMethods
		/// <summary>
		/// Only IDAuthorizationUser and Value are checked for DBNull, where they become Guid.Empty
		/// and null; the other three columns go through DWConvertion.ToGuid unchecked.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
			if (!(dr["IDAuthorizationUser"] is DBNull)) m_IDAuthorizationUser = DWConvertion.ToGuid(dr["IDAuthorizationUser"]);
			else m_IDAuthorizationUser = Guid.Empty;
			m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			if (!(dr["Value"] is DBNull)) m_Value = (string)dr["Value"];
			else m_Value = null;
		}

		#endregion

		#region Attribute Properties
		public System.Guid ID
		{
			get
			{
				// This lazy-load guard is repeated in every getter, so reading any property may
				// trigger the load before the field is returned.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public System.Guid IDFolderReport
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDFolderReport;
			}
		}

		public System.Guid IDAuthorizationUser
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDAuthorizationUser;
			}
		}

		public System.Guid IDSetting
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDSetting;
			}
		}

		public string Value
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Value;
			}
		}
		#endregion
	}
}
