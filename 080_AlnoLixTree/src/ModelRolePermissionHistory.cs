/*
 * Holds one stored history state of a role-to-permission link. RefreshMember copies the ID, IDRole
 * and IDPermission columns of a DataRow into fields. Each getter calls GetMembers while Loaded is
 * false, so the values are fetched on first read.
 */
using System;
using System.Data;
using AlnoLix.LogAPI.Main;
using AlnoLix.LogAPI.Config;
using AlnoLix.Tools;


namespace AlnoLix.Tree
{
	public class ModelRolePermissionHistory : HistoryBase 
	{
		
		private Guid			m_ID;
		private Guid			m_IDRole;
		private Guid			m_IDPermission;
		
		internal ModelRolePermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		/// <summary>
		/// The row must carry all three columns; DWConvertion.ToGuid turns each cell into a Guid.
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
				if(!Loaded)
					GetMembers();
				return m_ID;
			}
		}
		
		
		public Guid IDRole 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_IDRole;
			}
		}
		
		
		public Guid IDPermission 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_IDPermission;
			}
		}
		
	}
}
