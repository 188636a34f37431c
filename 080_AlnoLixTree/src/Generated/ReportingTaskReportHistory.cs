// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Read-only snapshot of one stored version of a record with three Guid columns. There are no
	/// setters, so only RefreshMember changes the fields.
	/// </summary>
	public class ReportingTaskReportHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReportingTask;
		private Guid m_IDCombReport;

		internal ReportingTaskReportHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Copies the ID, IDReportingTask and IDCombReport columns by name. The row must contain
		/// all three, or the DataRow indexer throws.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingTask = DWConvertion.ToGuid(dr["IDReportingTask"]);
			m_IDCombReport = DWConvertion.ToGuid(dr["IDCombReport"]);
		}

		public Guid ID
		{
			get
			{
				// While Loaded is false, GetMembers is called before the field is read. Until
				// RefreshMember runs, the field holds Guid.Empty.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDReportingTask
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingTask;
			}
		}

		public Guid IDCombReport
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDCombReport;
			}
		}
	}
}
