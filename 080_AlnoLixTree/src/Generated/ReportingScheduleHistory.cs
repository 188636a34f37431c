// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds three read-only Guid columns of one history row; each getter calls the inherited
	/// GetMembers while Loaded is false, then returns its field.
	/// </summary>
	public class ReportingScheduleHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReporting;
		private Guid m_IDReportingBook;

		internal ReportingScheduleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Columns are read by name, so a row without ID, IDReporting or IDReportingBook throws
		/// from the DataRow indexer.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			m_IDReportingBook = DWConvertion.ToGuid(dr["IDReportingBook"]);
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

		public Guid IDReportingBook
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingBook;
			}
		}
	}
}
