// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only history record of a role setting; each getter calls GetMembers while Loaded is
	/// false, and this class has no setters or UpdateMember.
	/// </summary>
	public class ApplicationBookingStoreRoleSettingHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDSetting;
		private string m_Value;

		internal ApplicationBookingStoreRoleSettingHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			// Value is the only text column; DBNull becomes null, and any other value is stored
			// through ToString, so non-string column types arrive as their text form.
			m_Value = dr["Value"] is DBNull ? null : dr["Value"].ToString();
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

		public Guid IDRole
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDRole;
			}
		}

		public Guid IDSetting
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDSetting;
			}
		}

		public string Value
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Value;
			}
		}
	}
}
