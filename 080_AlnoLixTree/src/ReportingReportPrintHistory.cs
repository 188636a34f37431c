/*
 * Holds one read-only snapshot of a report print record taken from a history row. RefreshMember
 * copies the row's columns into private fields. Every public getter first calls the base
 * GetMembers when Loaded is false and then returns its field, so values are fetched on first read
 * rather than at construction. No member here writes back, so instances only expose stored values.
 */
using System;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Resource;
using AlnoLix.Logs;
using AlnoLix.Tools;
using AlnoLix.Tree;
using Torvodex.Common.Tools;

namespace AlnoLix.Tree
{
	public class ReportingReportPrintHistory : HistoryBase
	{
	
		private Guid m_ID;
		private Guid m_IDReportingFolderPrint;
		private Guid m_IDReportingReport;
		private string m_XMLContent;
		private Guid m_IDXMLContentDefinition;
		
		internal ReportingReportPrintHistory(DataObjectBase Parent):base(Parent)
		{}
		
		/// <summary>
		/// Nullable columns map to defaults: a DBNull folder-print or XML-definition ID becomes
		/// Guid.Empty and a DBNull XML column becomes null. ID and IDReportingReport are converted
		/// without any DBNull check.
		/// </summary>
		internal override  void RefreshMember(System.Data.DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			if (!(dr["IDReportingFolderPrint"] is System.DBNull))
			{
				this.m_IDReportingFolderPrint = DWConvertion.ToGuid(dr["IDReportingFolderPrint"]);
			}
			else
			{
				this.m_IDReportingFolderPrint = System.Guid.Empty;
			}
			this.m_IDReportingReport = DWConvertion.ToGuid(dr["IDReportingReport"]);
			if (!(dr["XMLContent"] is System.DBNull))
			{
				this.m_XMLContent = (string)dr["XMLContent"];
			}
			else
			{
				this.m_XMLContent = null;
			}
			if (!(dr["IDXMLContentDefinition"] is System.DBNull))
			{
				this.m_IDXMLContentDefinition = DWConvertion.ToGuid(dr["IDXMLContentDefinition"]);
			}
			else
			{
				this.m_IDXMLContentDefinition = System.Guid.Empty;
			}
		}
		


		#region property ID
		public Guid ID
		{
            get 
            { 
				if (!this.Loaded) 
				{
					GetMembers();
				}
				return this.m_ID; 
            }
		}
		#endregion
		
		#region property IDReportingFolderPrint
		public Guid IDReportingFolderPrint
		{
            get 
            { 
				if (!this.Loaded) 
				{
					GetMembers();
				}
				return this.m_IDReportingFolderPrint; 
            }
		}
		#endregion
		
		#region property IDReportingReport
		public Guid IDReportingReport
		{
            get 
            { 
				if (!this.Loaded) 
				{
					GetMembers();
				}
				return this.m_IDReportingReport; 
            }
		}
		#endregion
		
		#region property XMLContent
		/// <summary>
		/// Returns null when the stored XML column was DBNull, so callers need a null check before
		/// parsing.
		/// </summary>
		public string XMLContent
		{
            get 
            { 
				if (!this.Loaded) 
				{
					GetMembers();
				}
				return this.m_XMLContent; 
            }
		}
		#endregion
		
		#region property IDXMLContentDefinition
		public Guid IDXMLContentDefinition
		{
            get 
            { 
				if (!this.Loaded) 
				{
					GetMembers();
				}
				return this.m_IDXMLContentDefinition; 
            }
		}
		#endregion
	}
}
