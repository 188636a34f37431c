/*
 * Holds one read-only history row for a report action: its ID, the owning book and report, the
 * action XML, and the ID of its definition. RefreshMember fills the fields from a DataRow. Each
 * getter first calls GetMembers when the base reports the row as not yet loaded, so the first
 * property read triggers the load.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;
using AlnoLix.ServerAPI.PropertyModel;
using AlnoLix.Tools.ErrorManagement;


namespace AlnoLix.Tree
{
	public class ReportingBookReportActionHistory: HistoryBase
	{

		private System.Guid m_ID;
		private System.Guid m_IDReportingBook;
		private System.Guid m_IDReportingReport;
		private string m_XMLAction;
		private System.Guid m_IDXMLActionDefinition;

		internal ReportingBookReportActionHistory( DataObjectBase Parent ) :
			base( Parent )
		{
		}

		internal override void RefreshMember( DataRow dr )
		{
			m_ID = DWConvertion.ToGuid( dr["ID"] );
			m_IDReportingBook = DWConvertion.ToGuid( dr["IDReportingBook"] );
			m_IDReportingReport = DWConvertion.ToGuid( dr["IDReportingReport"] );
			// XMLAction and IDXMLActionDefinition are the only nullable columns. A database null
			// becomes a null string or Guid.Empty, while the other three columns are converted
			// directly.
			if( !( dr["XMLAction"] is System.DBNull ) )
			{
				m_XMLAction = (string) dr["XMLAction"];
			}
			else
			{
				m_XMLAction = null;
			}
			if( !( dr["IDXMLActionDefinition"] is System.DBNull ) )
			{
				m_IDXMLActionDefinition = DWConvertion.ToGuid( dr["IDXMLActionDefinition"] );
			}
			else
			{
				m_IDXMLActionDefinition = System.Guid.Empty;
			}
		}
		/// <summary>
		/// No setters exist, so history values can change only by reloading the row.
		/// </summary>
		public  System.Guid ID
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public  System.Guid IDReportingBook
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDReportingBook;
			}
		}
		public  System.Guid IDReportingReport
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDReportingReport;
			}
		}
		public  string XMLAction
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_XMLAction;
			}
		}
		public  System.Guid IDXMLActionDefinition
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDXMLActionDefinition;
			}
		}
	}
}
