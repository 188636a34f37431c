/*
 * Holds one stored snapshot of an application planning definition and exposes its values as
 * read-only properties. RefreshMember copies a data row's columns into the private fields. Every
 * property getter first checks the base class's Loaded flag and calls GetMembers when it is false,
 * so the fields are filled lazily on first read rather than at construction.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.DWExpression;
using AlnoLix.Tools.Log;
using AlnoLix.Tree.Olap;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

using log = AlnoLix.LogAPI;

namespace AlnoLix.Tree
{
	#region ApplicationPlanningDefinitionHistory

	public class ApplicationPlanningDefinitionHistory : HistoryBase
	{
		#region Data members

		private System.Guid	m_ID; 					//GUID
		private System.Guid m_IDApplicationPlanning;
		private string		m_Name;					//VARCHAR(255)
		private string		m_Description; 			//VARCHAR(512)
		private string	m_XML;
		private System.Guid m_IDXMLDefinition;

		#endregion

		#region Constructor
		internal ApplicationPlanningDefinitionHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		#endregion

		#region Search / Refresh methods

		/// <summary>
		/// Name and XML are cast straight from the row, so the row must hold non-null strings
		/// there; a DBNull would fail the cast. Description and IDXMLDefinition tolerate nulls and
		/// map them to null and Guid.Empty respectively.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDApplicationPlanning = DWConvertion.ToGuid(dr["IDApplicationPlanning"]);
			m_Name = (String)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
				m_Description = (String)dr["Description"];
			else
				m_Description = null;
			m_XML = (String)dr["XML"];
			if (!(dr["IDXMLDefinition"] is System.DBNull))
				m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			else
				m_IDXMLDefinition = Guid.Empty;
		}

		#endregion

		#region Properties

		public System.Guid ID
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();

				return m_ID;
			}
		}
		
		public System.Guid IDApplicationPlanning
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();

				return m_IDApplicationPlanning;
			}
		}

		public string Name
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();

				return m_Name;
			}
		}

		public string Description
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();

				return m_Description;
			}
		}

		public string XML
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();

				return m_XML;
			}
		}

		public System.Guid IDXMLDefinition
		{
			get
			{
				if (!this.Loaded)
					this.GetMembers();

				return m_IDXMLDefinition;
			}
		}
		#endregion
	}
	#endregion
}
