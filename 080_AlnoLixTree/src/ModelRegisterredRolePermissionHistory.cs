using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains read access satus information of all histories.
	/// </summary>
	public class ModelRegisterredRolePermissionHistory : HistoryBase
	{
		/// <summary>
		/// Read-only snapshot of one role permission at a stamped version.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDRolePerm;
		private Guid m_IDRegisterredApplication;
		
		internal ModelRegisterredRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{}
		
		/// <summary>
		/// All three columns must hold valid Guid values.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRolePerm = DWConvertion.ToGuid(dr["IDRolePerm"]);
			m_IDRegisterredApplication = DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}
		
		/// <summary>
		/// History access to property ID of ModelRegisterredRolePermission.ID
		/// </summary>
		public Guid ID
		{
			get
			{
				// Values are loaded on first access, so reading any property may query the server.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		
		/// <summary>
		/// History access to property IDRolePerm of ModelRegisterredRolePermission.ID
		/// </summary>
		public Guid IDRolePerm
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDRolePerm;
			}
		}
		
		/// <summary>
		/// History access to property IDRegisterredApplication of ModelRegisterredRolePermission.ID
		/// </summary>
		public Guid IDRegisterredApplication
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDRegisterredApplication;
			}
		}
	}
}
