/*
 * Holds one saved snapshot of a reporting folder role setting. RefreshMember copies the ID,
 * folder, role and setting GUIDs and the nullable Value from a DataRow. Each public getter first
 * calls GetMembers while Loaded is false, so values load on the first read.
 */
using System;
using System.Data;

namespace AlnoLix.Tree
{
	public class ReportingFolderRoleSettingHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDReportingRole;
		private Guid m_IDSetting;
		private string m_Value;

		internal ReportingFolderRoleSettingHistory(DataObjectBase Parent)
			: base(Parent) { }

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDFolderReport = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDFolderReport"]);
			m_IDReportingRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReportingRole"]);
			m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
			// A database NULL becomes a null string. Any other value is cast straight to String,
			// so a non-text column value throws InvalidCastException here.
			if (!(dr["Value"] is DBNull))
			{
				m_Value = (String)dr["Value"];
			}
			else
				m_Value = null;
		
		}

		public Guid ID
		{
			get 
			{ 
				if(!Loaded)
					GetMembers();
				return m_ID; 
			}
		}
		public Guid IDFolderReport
		{
			get 
			{ 
				if(!Loaded)
					GetMembers();
				return m_IDFolderReport; 
			}
		}
		public Guid IDReportingRole
		{
			get 
			{ 
				if(!Loaded)
					GetMembers();
				return m_IDReportingRole; 
			}
		}
		public Guid IDSetting
		{
			get 
			{ 
				if(!Loaded)
					GetMembers();
				return m_IDSetting; 
			}
		}
		public string Value
		{
			get 
			{ 
				if(!Loaded)
					GetMembers();
				return m_Value; 
			}
		}

	}
}
