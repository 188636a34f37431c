using System;
using System.Data;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Contains read access satus information of all histories.
	/// </summary>
	public class ModelDocumentationExcelHistory : HistoryBase
	{
		/// <summary>
		/// Read-only snapshot of a documentation export definition at a stamped version.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Name;
		private string m_Description;
		private string m_DestinationFilename;
		private string m_Templatename;
		private Guid m_IDModelSQLList;
		
		internal ModelDocumentationExcelHistory(DataObjectBase Parent) : base(Parent)
		{}
		
		/// <summary>
		/// Name must not be DBNull. The other strings become null when the database value is
		/// DBNull, and a DBNull IDModelSQLList becomes Guid.Empty.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			m_Name = (string)(dr["Name"]);
			if (!(dr["Description"] is DBNull))
			{
				m_Description = (string)(dr["Description"]);
			}
			else
			{
				m_Description = null;
			}
			if (!(dr["DestinationFilename"] is DBNull))
			{
				m_DestinationFilename = (string)(dr["DestinationFilename"]);
			}
			else
			{
				m_DestinationFilename = null;
			}
			if (!(dr["Templatename"] is DBNull))
			{
				m_Templatename = (string)(dr["Templatename"]);
			}
			else
			{
				m_Templatename = null;
			}
			if (!(dr["IDModelSQLList"] is DBNull))
			{
				m_IDModelSQLList = DWConvertion.ToGuid(dr["IDModelSQLList"]);
			}
			else
			{
				m_IDModelSQLList = Guid.Empty;
			}
		}
		
		/// <summary>
		/// History access to property ID of ModelDocumentationExcel.ID
		/// </summary>
		public Guid ID
		{
			get
			{
				// The first access to any property loads all values.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		
		/// <summary>
		/// History access to property IDModel of ModelDocumentationExcel.ID
		/// </summary>
		public Guid IDModel
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModel;
			}
		}
		
		/// <summary>
		/// History access to property Name of ModelDocumentationExcel.ID
		/// </summary>
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		
		/// <summary>
		/// History access to property Description of ModelDocumentationExcel.ID
		/// </summary>
		public string Description
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}
		
		/// <summary>
		/// History access to property DestinationFilename of ModelDocumentationExcel.ID
		/// </summary>
		public string DestinationFilename
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_DestinationFilename;
			}
		}
		
		/// <summary>
		/// History access to property Templatename of ModelDocumentationExcel.ID
		/// </summary>
		public string Templatename
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Templatename;
			}
		}
		
		/// <summary>
		/// History access to property IDModelSQLList of ModelDocumentationExcel.ID
		/// </summary>
		public Guid IDModelSQLList
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModelSQLList;
			}
		}
	}
}
