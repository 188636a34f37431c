// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingRolePermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDPermission;

		internal ReportingRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Fills all three Guid fields from the row's ID, IDRole and IDPermission columns through
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}

		public Guid ID
		{
			get
			{
				// Every getter calls the inherited GetMembers while Loaded is false before
				// returning its field. Reading any one of the three properties can therefore
				// trigger the fetch.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDRole
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDRole;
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
