using System;
using System.Data;
using AlnoLix.Tools;

using AlnoLix.Tree;

namespace AlnoLix.Tree {
    /// <summary>
    /// One stored version of a report variable. Each getter loads the members on first use.
    /// </summary>
    public class ReportingReportVariableHistory : HistoryBase
    {
		private System.Guid m_ID;
		private System.Guid m_IDReportingReport;
		private string m_Name;
		private string m_Description;
		private int m_Persistency;


	
		internal ReportingReportVariableHistory(DataObjectBase Parent) : base(Parent) {
		}
		
	

		internal override void RefreshMember(DataRow dr) {
			// Name and Persistency are read without a DBNull check, so NULL in those columns makes
			// the load fail; only Description may be NULL.
			m_ID=DWConvertion.ToGuid(dr["ID"]);
			m_IDReportingReport=DWConvertion.ToGuid(dr["IDReportingReport"]);
			m_Name=(string)dr["Name"];
			if(!( dr["Description"] is DBNull)){
			m_Description= (string)dr["Description"];
			} else {
				m_Description = null;
			}
			m_Persistency=System.Convert.ToInt32(dr["Persistency"]);
		}
		

		
	 
		
				
		/// <summary>
		/// Persistent member referencing the unique object's identification ID property. This is database-wide unique.
		/// </summary>
		/// <value></value>
		public System.Guid ID {
			get { 
				if (!this.Loaded) {this.GetMembers();}
				return this.m_ID;
			}
		}
		
				
		/// <summary>
		/// Persistent member referencing ID property of ReportingReport.
		/// </summary>
		/// <value></value>
		public System.Guid IDReportingReport {
			get { 
				if (!this.Loaded) {this.GetMembers();}
				return this.m_IDReportingReport;
			}
		}
		
				
		/// <summary>
		/// Persistent member for name.
		/// </summary>
		/// <value></value>
		public string Name {
			get { 
				if (!this.Loaded) {this.GetMembers();}
				return this.m_Name;
			}
		}
		
				
		/// <summary>
		/// Persistent member for description.
		/// </summary>
		/// <value></value>
		public string Description {
			get { 
				if (!this.Loaded) {this.GetMembers();}
				return this.m_Description;
			}
		}
		
				
		/// <summary>
		/// Persistent member for persistency.
		/// </summary>
		/// <value></value>
		public int Persistency {
			get { 
				if (!this.Loaded) {this.GetMembers();}
				return this.m_Persistency;
			}
		}
		
    }
}
