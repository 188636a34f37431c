using System;
using System.Data;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ReportingReportVariableVarHistory stamp obtect for class <see cref="ReportingReportVariableVar"/>.
	/// </summary>
	public class ReportingReportVariableVarHistory : HistoryBase
	{
		/// <summary>
		/// Constructor of ReportingReportVariableVarHistory.
		/// </summary>
		/// <param name="Parent">Parent object for Stamp.</param>
		internal ReportingReportVariableVarHistory(DataObjectBase Parent): base(Parent)
		{
		}
		/// <summary>
		/// Refresh member from source.
		/// </summary>
		/// <param name="dr">Source object.</param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingReportVariable = DWConvertion.ToGuid(dr["IDReportingReportVariable"]);
			// A null role or authorization becomes Guid.Empty, and a null Content becomes null, so
			// callers cannot tell Empty apart from a missing value.
			if (!(dr["IDRoleOrAuthorization"] is System.DBNull))
				m_IDRoleOrAuthorization = DWConvertion.ToGuid(dr["IDRoleOrAuthorization"]);
			else m_IDRoleOrAuthorization = Guid.Empty;
			if (!(dr["Content"] is System.DBNull))
				m_Content = (string)dr["Content"];
			else m_Content = null;
		}
		/// <summary>
		/// These fields are filled only when a getter first finds the stamp not loaded.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDReportingReportVariable;
		private Guid m_IDRoleOrAuthorization;
		private string m_Content;
		/// <summary>
		/// the stamped value of ID property.
		/// </summary>
		public Guid ID {get {if (!Loaded)GetMembers(); return m_ID;}}
		/// <summary>
		/// the stamped value of IDReportingReportVariable property.
		/// </summary>
		public Guid IDReportingReportVariable {get {if (!Loaded)GetMembers(); return m_IDReportingReportVariable;}}
		/// <summary>
		/// the stamped value of IDRoleOrAuthorization property.
		/// </summary>
		public Guid IDRoleOrAuthorization {get {if (!Loaded)GetMembers(); return m_IDRoleOrAuthorization;}}
		/// <summary>
		/// the stamped value of Content property.
		/// </summary>
		public string Content {get {if (!Loaded)GetMembers(); return m_Content;}}
		
	}
}
