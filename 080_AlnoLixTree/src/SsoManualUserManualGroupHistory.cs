using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is a History (i.e., change record) for the SsoManualUserManualGroup entity (table).
	/// </summary>
	public class SsoManualUserManualGroupHistory : HistoryBase
	{

		private System.Guid m_ID;
		private System.Guid m_IDManualUser;
		private System.Guid m_IDManualGroup;


		/// <summary>
		/// Constructs an instance of this entity history
		/// </summary>
		internal SsoManualUserManualGroupHistory(DataObjectBase Parent) : base(Parent)
		{}


/// <summary>
/// Fills the fields from one history row. All three identifier columns go through
/// DWConvertion.ToGuid.
/// </summary>
internal override void RefreshMember(DataRow dr)
{
m_ID = DWConvertion.ToGuid(dr["ID"]);
m_IDManualUser = DWConvertion.ToGuid(dr["IDManualUser"]);
m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);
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

		public System.Guid IDManualUser
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_IDManualUser;
			}
		}

		public System.Guid IDManualGroup
		{
			get
			{
				if(!Loaded) GetMembers();
				return m_IDManualGroup;
			}
		}

	}
}
