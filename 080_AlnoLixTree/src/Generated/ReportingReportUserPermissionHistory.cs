// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only snapshot of one permission row from history; no property has a setter.
	/// </summary>
	public class ReportingReportUserPermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDPermission;

		internal ReportingReportUserPermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies the four GUID columns of the history row through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}

		/// <summary>
		/// Each getter calls GetMembers while Loaded is false, so the first read of any property
		/// can trigger it, including this ID.
		/// </summary>
		public Guid ID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDFolderReport
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDFolderReport;
			}
		}

		public Guid IDAuthorizationObject
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDAuthorizationObject;
			}
		}

		public Guid IDPermission
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDPermission;
			}
		}
	}
}
