// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds a history snapshot with three Guid fields. RefreshMember fills them from a row, and
	/// each getter calls GetMembers first while Loaded is false.
	/// </summary>
	public class RegisterredRolePermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDRepositoryRolePermission;
		private Guid m_IDRegisterredApplication;

		internal RegisterredRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Every column goes through DWConvertion.ToGuid, so the row must contain all three
			// names.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRepositoryRolePermission = DWConvertion.ToGuid(dr["IDRepositoryRolePermission"]);
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}

		public Guid ID
		{
			get
			{
				// This load check is repeated in every getter, so any property can trigger the
				// load.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDRepositoryRolePermission
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDRepositoryRolePermission;
			}
		}

		public Guid IDRegisterredApplication
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDRegisterredApplication;
			}
		}
	}
}
