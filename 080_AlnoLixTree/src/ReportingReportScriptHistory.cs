using System;
using System.Data;

using Torvodex.Common.Tools;

namespace AlnoLix.Tree
{

/// <summary>
/// The classes are the base for the data model - a part of the 
/// high-level OM. The src code is autogenderated and by hand editing is 
/// highly UNRECOMMENDED! 
/// BASE OBJECT FOR the ReportingScript - defines the config parameters of that object.
/// </summary>
/// <created>Monday, October 30, 2006</created>
/// <group>AdapterManager</group>

public class ReportingReportScriptHistory : HistoryBase {

    private System.Guid m_ID;
    private System.Guid m_IDReportingReport;
    private System.Guid m_IDReportingScript;

	/// <summary>
	/// ctor - primarily for internal use.
	/// </summary>
	internal ReportingReportScriptHistory(DataObjectBase Parent) : base(Parent) {
	} // ctor

	/// <summary>
	/// fill a object from a DB data row
	/// </summary>
	internal override void RefreshMember(DataRow dr) {
		// No DBNull check is made here; these columns are passed as raw values, not strings.
		m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]) ;
		m_IDReportingReport = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReportingReport"]) ;
		m_IDReportingScript = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReportingScript"]) ;
	} // RefreshMember	

/* public properties */
	/// <summary>
	/// ID
	/// Property. Returns the value from the member without lists or refs.
	/// </summary>
	public System.Guid ID {
		get {
			// Each getter loads the members on first access if they are not yet loaded.
			if (!this.Loaded) { this.GetMembers(); }
			return m_ID;
		}
	}// ID

	/// <summary>
	/// IDReportingReport
	/// Property. Returns the value from the member without lists or refs.
	/// </summary>
	public System.Guid IDReportingReport {
		get {
			if (!this.Loaded) { this.GetMembers(); }
			return m_IDReportingReport;
		}
	}// IDReportingReport

	/// <summary>
	/// IDReportingScript
	/// Property. Returns the value from the member without lists or refs.
	/// </summary>
	public System.Guid IDReportingScript {
		get {
			if (!this.Loaded) { this.GetMembers(); }
			return m_IDReportingScript;
		}
	}// IDReportingScript
}// class ReportingReportScriptHistory :

} // namespace AlnoLix.Tree
