/*
 * Holds one read-only historical row of a reporting folder print, built on HistoryBase.
 * RefreshMember copies the columns into fields and maps DBNull to null or Guid.Empty. Each
 * property first calls GetMembers when Loaded is false, then returns the stored field, and there
 * are no setters.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Log;

	/// <summary>
	/// </summary>
	public class ReportingFolderPrintHistory :
		AlnoLix.Tree.HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReportingFolder;
		private string m_Name;
		private string m_Description;
		private string m_XMLPrintLayout;
		private Guid m_IDXMLPrintLayoutDefinition;
		private string m_XMLPageLayout;
		private Guid m_IDXMLPageLayoutDefinition;


		internal ReportingFolderPrintHistory(DataObjectBase Parent) : base(Parent)
		{
		} //  ReportingFolderPrint


		/// <summary>
		/// Column names are written out as literals here and must match the historical row. Name is
		/// cast without a DBNull check, and both XML layouts are read together with the other
		/// columns rather than lazily.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid((dr["ID"]));
			m_IDReportingFolder = DWConvertion.ToGuid((dr["IDReportingFolder"]));
			m_Name = (string)dr["Name"];
			if ((!(dr["Description"] is DBNull)))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			} // if			
			if ((!(dr["XMLPrintLayout"] is DBNull)))
			{
				m_XMLPrintLayout = (string)dr["XMLPrintLayout"];
			}
			else
			{
				m_XMLPrintLayout = null;
			} // if			
			// A DBNull definition id reads as Guid.Empty.
			if ((!(dr["IDXMLPrintLayoutDefinition"] is DBNull)))
			{
				m_IDXMLPrintLayoutDefinition = DWConvertion.ToGuid((dr["IDXMLPrintLayoutDefinition"]));
			}
			else
			{
				m_IDXMLPrintLayoutDefinition = Guid.Empty;
			} // if			
			if ((!(dr["XMLPageLayout"] is DBNull)))
			{
				m_XMLPageLayout = (string)dr["XMLPageLayout"];
			}
			else
			{
				m_XMLPageLayout = null;
			} // if			
			if ((!(dr["IDXMLPageLayoutDefinition"] is DBNull)))
			{
				m_IDXMLPageLayoutDefinition = DWConvertion.ToGuid((dr["IDXMLPageLayoutDefinition"]));
			}
			else
			{
				m_IDXMLPageLayoutDefinition = Guid.Empty;
			} // if			
		}  //  RefreshMember

		/// <summary></summary>
		public Guid ID
		{
			get
			{
				// When Loaded is false nothing has been read yet, so the first property read
				// triggers GetMembers and later reads return the cached field. Every other
				// property repeats this check.
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_ID;
			} // get
		} //  ID


		/// <summary></summary>
		public Guid IDReportingFolder
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_IDReportingFolder;
			} // get
		} //  IDReportingFolder


		/// <summary></summary>
		public string Name
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_Name;
			} // get
		} //  Name


		/// <summary></summary>
		public string Description
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_Description;
			} // get
		} //  Description


		/// <summary></summary>
		public string XMLPrintLayout
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_XMLPrintLayout;
			} // get
		} //  XMLPrintLayout


		/// <summary></summary>
		public Guid IDXMLPrintLayoutDefinition
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_IDXMLPrintLayoutDefinition;
			} // get
		} //  IDXMLPrintLayoutDefinition


		/// <summary></summary>
		public string XMLPageLayout
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_XMLPageLayout;
			} // get
		} //  XMLPageLayout


		/// <summary></summary>
		public Guid IDXMLPageLayoutDefinition
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_IDXMLPageLayoutDefinition;
			} // get
		} //  IDXMLPageLayoutDefinition

	} // ReportingFolderPrintHistory
} // AlnoLix.Tree
