// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds one read-only record of the four SsoManualGroupRole id columns. Every getter calls
	/// GetMembers first while Loaded is false, and the fields change only in RefreshMember.
	/// </summary>
	public class SsoManualGroupRoleHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDCombAuthObj;
		private Guid m_IDRole;
		private Guid m_IDSsoManualGroup;

		internal SsoManualGroupRoleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Like the live class, this has no DBNull handling: each column goes through
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDSsoManualGroup = DWConvertion.ToGuid(dr["IDSsoManualGroup"]);
		}

		public Guid ID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDCombAuthObj
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDCombAuthObj;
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

		public Guid IDSsoManualGroup
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDSsoManualGroup;
			}
		}
	}
}
