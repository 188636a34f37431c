// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// One historical snapshot of a permission record, filled from a history row through
	/// RefreshMember; Loaded and GetMembers come from HistoryBase.
	/// </summary>
	public class AleaUserPermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDPermission;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDProjectOrModel;

		internal AleaUserPermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies the four ID columns from the row by name, so each column must be present in the
		/// row or the DataRow indexer throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter first loads the snapshot when Loaded is false and then returns the
				// stored field, so reading any one property loads all four.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDPermission
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDPermission;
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

		public Guid IDProjectOrModel
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectOrModel;
			}
		}
	}
}
