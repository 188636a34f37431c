/*
 * Holds one history row of a role-to-authorization-object link as three Guids. RefreshMember fills
 * them from the ID, IDRole and IDAuthorizationObject columns, and each getter calls GetMembers
 * first while Loaded is false, so values load on first read.
 */
namespace AlnoLix.Tree
{
	using System;

	
	public class ApplicationPlanningRoleAuthorizationObjectHistory : HistoryBase
	{
		
		private System.Guid m_ID;
		
		private System.Guid m_IDRole;
		
		private System.Guid m_IDAuthorizationObject;
		
		internal ApplicationPlanningRoleAuthorizationObjectHistory(DataObjectBase Parent) : base(Parent)
		{ }
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRole"]);
			m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
		}
		
		public System.Guid ID
		{
			get
			{
				if (!Loaded)
					this.GetMembers();
				return m_ID;
			}
		}

		public System.Guid IDRole
		{
			get
			{
				if (!Loaded)
					this.GetMembers();
				return m_IDRole;
			}
		}

		public System.Guid IDAuthorizationObject
		{
			get
			{
				if (!Loaded)
					this.GetMembers();
				return m_IDAuthorizationObject;
			}
		}
	}
}
