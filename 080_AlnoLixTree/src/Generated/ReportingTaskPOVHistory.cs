// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds three Guid columns and two string columns of one history row, all read-only. Every
	/// getter calls the inherited GetMembers while Loaded is false, then returns its field.
	/// </summary>
	public class ReportingTaskPOVHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReportingTaskReport;
		private Guid m_IDReportingPov;
		private string m_StartUniqueMemberName;
		private string m_StopUniqueMemberName;

		internal ReportingTaskPOVHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Columns are read by name, so a row lacking any of these five columns throws from the
		/// DataRow indexer.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingTaskReport = DWConvertion.ToGuid(dr["IDReportingTaskReport"]);
			m_IDReportingPov = DWConvertion.ToGuid(dr["IDReportingPov"]);
			// The two member-name columns map DBNull to null and any other value to its ToString
			// text.
			m_StartUniqueMemberName = dr["StartUniqueMemberName"] is DBNull ? null : dr["StartUniqueMemberName"].ToString();
			m_StopUniqueMemberName = dr["StopUniqueMemberName"] is DBNull ? null : dr["StopUniqueMemberName"].ToString();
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

		public Guid IDReportingTaskReport
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingTaskReport;
			}
		}

		public Guid IDReportingPov
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingPov;
			}
		}

		public string StartUniqueMemberName
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_StartUniqueMemberName;
			}
		}

		public string StopUniqueMemberName
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_StopUniqueMemberName;
			}
		}
	}
}
