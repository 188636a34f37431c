// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Exposes the ID, name and description of a role history record as read-only properties that
	/// load on demand; each getter calls the inherited GetMembers while Loaded is false, then
	/// returns the field that RefreshMember copies from a DataRow.
	/// </summary>
	public class SsoRoleHistory : HistoryBase
	{
		private Guid m_ID;
		private string m_Name;
		private string m_Description;

		internal SsoRoleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// DBNull text columns become null rather than an empty string.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
		}

		public Guid ID
		{
			get
			{
				// Without this check, a getter on an unloaded object would return default values.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public string Name
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}

		public string Description
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Description;
			}
		}
	}
}
