// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Carries the four IDs of one joined-user history row; every getter calls GetMembers while
	/// Loaded is false, so the check repeats on each read until Loaded turns true.
	/// </summary>
	public class ReportingJoinedUserHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReporting;
		private Guid m_IDOriginalUser;
		private Guid m_IDMappedUser;

		internal ReportingJoinedUserHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Reads the four columns by literal name through DWConvertion.ToGuid; the names must match
		/// the history row's columns exactly, or the DataRow indexer throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			m_IDOriginalUser = DWConvertion.ToGuid(dr["IDOriginalUser"]);
			m_IDMappedUser = DWConvertion.ToGuid(dr["IDMappedUser"]);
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

		public Guid IDReporting
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReporting;
			}
		}

		public Guid IDOriginalUser
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDOriginalUser;
			}
		}

		public Guid IDMappedUser
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDMappedUser;
			}
		}
	}
}
