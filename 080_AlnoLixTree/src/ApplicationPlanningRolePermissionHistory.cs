/*
 * Holds one history snapshot of a role-permission link. RefreshMember copies the ID, IDRole and
 * IDPermission columns of a DataRow into private fields. The three read-only properties return
 * those fields, each first calling the inherited GetMembers while Loaded is false.
 */
using System; 
using System.Data;
using AlnoLix.Tools; 

namespace AlnoLix.Tree
{
	public class ApplicationPlanningRolePermissionHistory : HistoryBase
	{	
		#region Private Members
		private System.Guid m_ID;
		private System.Guid m_IDRole;
		private System.Guid m_IDPermission;
		#endregion			
		#region Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------		
		internal ApplicationPlanningRolePermissionHistory(DataObjectBase Parent): base(Parent)
		{
		}
		#endregion
		#region Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method initiates all data members of an ApplicationPlanningRolePermissionHistory from a valid DataRow.
		/// </summary>
		/// <param name="dr">A DataRow with all data member values.</param>
		internal override void RefreshMember(DataRow dr)
		{
			// Unlike the nullable columns in the setting history, no column here is checked for
			// DBNull. All three values go straight to DWConvertion.ToGuid.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}

		#endregion
		#region Public Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		public System.Guid ID
		{
			get
			{
				// This is the same deferred-load check the other getters use. Until RefreshMember
				// applies a row, ID, IDRole and IDPermission keep their default of Guid.Empty.
				if (!Loaded)
					GetMembers();
				return this.m_ID;
			}
		}

		public System.Guid IDRole
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return this.m_IDRole;
			}
		}

		public System.Guid IDPermission
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return this.m_IDPermission;
			}
		}




		#endregion

	}
}
