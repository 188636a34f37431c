// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds the four values read from one ReportingReport history row and has no setters.
	/// </summary>
	public class ReportingReportHistory : HistoryBase
	{
		private Guid m_ID;
		/// <summary>
		/// Has no initializer, unlike ReportingReport.m_Name, so it is null before loading and also
		/// for a DBNull Name.
		/// </summary>
		private string m_Name;
		private Guid m_ReportingReportTypeID;
		private Guid m_IDReportingParentFolder;

		internal ReportingReportHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// A DBNull Name becomes null, and the three Guid columns go through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			m_ReportingReportTypeID = DWConvertion.ToGuid(dr["IDReportingReportType"]);
			m_IDReportingParentFolder = DWConvertion.ToGuid(dr["IDReportingParentFolder"]);
		}

		public Guid ID
		{
			get
			{
				// While Loaded is false the getter calls GetMembers first, so the first read of
				// any property starts it and later reads return the stored fields.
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

		public Guid ReportingReportTypeID
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ReportingReportTypeID;
			}
		}

		public Guid IDReportingParentFolder
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDReportingParentFolder;
			}
		}
	}
}
