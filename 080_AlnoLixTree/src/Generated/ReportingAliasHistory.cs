// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingAliasHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProjectAlias;
		private Guid m_IDReporting;

		internal ReportingAliasHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Fills all three Guid fields from one history row, converting each column with
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectAlias = DWConvertion.ToGuid(dr["IDProjectAlias"]);
			m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
		}

		public Guid ID
		{
			get
			{
				// Each getter calls GetMembers first while Loaded is false, so a field is returned
				// only after that load step has had its chance to fill it.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDProjectAlias
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectAlias;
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
	}
}
