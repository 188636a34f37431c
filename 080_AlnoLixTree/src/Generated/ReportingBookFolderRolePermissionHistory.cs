// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only history record for a role permission on a folder report: four Guids are copied
	/// from a history row by RefreshMember and exposed only through getters, with no setters.
	/// </summary>
	public class ReportingBookFolderRolePermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDModelRole;
		private Guid m_IDPermission;

		internal ReportingBookFolderRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
			m_IDModelRole = DWConvertion.ToGuid(dr["IDModelRole"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers first whenever Loaded is false, then returns the
				// stored field, so the fields change only through RefreshMember.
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

		public Guid IDModelRole
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelRole;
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
