// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds one historical row with three Guid fields, filled by RefreshMember from a DataRow
	/// whose columns are named ID, IDRolePerm and IDRegisterredApplication.
	/// </summary>
	public class ProjectRegisterredRolePermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDRolePerm;
		private Guid m_IDRegisterredApplication;

		internal ProjectRegisterredRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRolePerm = DWConvertion.ToGuid(dr["IDRolePerm"]);
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers while Loaded is false and then returns the field,
				// so the first read of any property triggers the load.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDRolePerm
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDRolePerm;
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
