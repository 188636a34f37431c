using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is a History (i.e., change record) for the SsoManualUserRole entity (table).
	/// </summary>
	public class SsoManualUserRoleHistory : HistoryBase
	{

		private System.Guid m_ID;
		private System.Guid m_IDCombAuthObj;
		private System.Guid m_IDRole;


		/// <summary>
		/// Constructs an instance of this entity history
		/// </summary>
		internal SsoManualUserRoleHistory(DataObjectBase Parent) : base(Parent)
		{}


/// <summary>
/// Fills the fields from one history row. All three identifier columns go through
/// DWConvertion.ToGuid.
/// </summary>
internal override void RefreshMember(DataRow dr)
{
m_ID = DWConvertion.ToGuid(dr["ID"]);
m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
}


//Member properties

		public System.Guid ID
		{
			// Each property loads the record on first access, so its fields are filled before they
			// are read.
			get
			{
				if(!Loaded) GetMembers();
				return m_ID;
			}
		}

		public System.Guid IDCombAuthObj
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_IDCombAuthObj;
			}
		}

		public System.Guid IDRole
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_IDRole;
			}
		}

	}
}
