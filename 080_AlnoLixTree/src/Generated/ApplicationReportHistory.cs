// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds one stored report row as a history entry and has no setters. Each getter calls
	/// GetMembers whenever Loaded is false, then returns its field.
	/// </summary>
	public class ApplicationReportHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDApplicationBookingStore;
		private string m_Caption;
		private string m_Description;
		private string m_Year;
		private string m_Period;
		private string m_Version;
		private string m_Entity;
		private int m_ReportType;
		private string m_XMLReport;
		private Guid m_IDXMLReportDefinition;

		internal ApplicationReportHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Null cells become null for text fields and 0 for ReportType, so a stored 0 and a missing
		/// report type read alike. Both Guid columns go through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDApplicationBookingStore = DWConvertion.ToGuid(dr["IDApplicationBookingStore"]);
			m_Caption = dr["Caption"] is DBNull ? null : dr["Caption"].ToString();
			m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			m_Year = dr["Year"] is DBNull ? null : dr["Year"].ToString();
			m_Period = dr["Period"] is DBNull ? null : dr["Period"].ToString();
			m_Version = dr["Version"] is DBNull ? null : dr["Version"].ToString();
			m_Entity = dr["Entity"] is DBNull ? null : dr["Entity"].ToString();
			// Convert.ToInt32 accepts any convertible cell type, e.g. a decimal 2.0 becomes 2. A
			// text cell that is not a number throws FormatException.
			m_ReportType = dr["ReportType"] is DBNull ? 0 : Convert.ToInt32(dr["ReportType"]);
			m_XMLReport = dr["XMLReport"] is DBNull ? null : dr["XMLReport"].ToString();
			m_IDXMLReportDefinition = DWConvertion.ToGuid(dr["IDXMLReportDefinition"]);
		}

		public Guid ID
		{
			get
			{
				// The load check comes before every field read in this class, ID included, so no
				// getter returns a field before GetMembers has had its chance to run.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDApplicationBookingStore
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDApplicationBookingStore;
			}
		}

		public string Caption
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Caption;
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

		public string Year
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Year;
			}
		}

		public string Period
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Period;
			}
		}

		public string Version
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Version;
			}
		}

		public string Entity
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_Entity;
			}
		}

		public int ReportType
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_ReportType;
			}
		}

		public string XMLReport
		{
			get
			{
				if (!Loaded)
					GetMembers();
				// The stored report text is returned exactly as read from the row; nothing here
				// parses it.
				return m_XMLReport;
			}
		}

		public Guid IDXMLReportDefinition
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDXMLReportDefinition;
			}
		}
	}
}
