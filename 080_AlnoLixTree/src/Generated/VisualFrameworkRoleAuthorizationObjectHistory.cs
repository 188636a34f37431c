// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Snapshot of three Guid columns, filled only by RefreshMember. Each getter calls GetMembers
	/// first when Loaded is false, and nothing in this class can change the values.
	/// </summary>
	public class VisualFrameworkRoleAuthorizationObjectHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDRole;
		private Guid m_IDAuthorizationObject;

		internal VisualFrameworkRoleAuthorizationObjectHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// All three columns go through DWConvertion.ToGuid. There is no DBNull branch, unlike the
		/// string and number columns of the other history rows.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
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

		public Guid IDAuthorizationObject
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDAuthorizationObject;
			}
		}
	}
}
