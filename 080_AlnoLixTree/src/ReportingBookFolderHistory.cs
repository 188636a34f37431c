/*
 * Represents one stamped historical version of a reporting book folder row, holding only ID
 * values, names, a description and a sort order. RefreshMember maps the row's columns into private
 * fields, turning DBNull in nullable columns into Guid.Empty for IDs or null for strings. Each
 * public getter calls the inherited GetMembers when Loaded is false before returning its field. No
 * lookup of the objects behind the stored IDs is done here.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ReportingBookFolderHistory : HistoryBase
	{
		#region Member variables

		private System.Guid       m_ID                            = System.Guid.Empty;
		private System.Guid        m_IDReportingParentBookFolder   = System.Guid.Empty;
		private System.Guid        m_IDReporting                   = System.Guid.Empty;
		private System.Guid        m_IDProjectNameSharedString     = System.Guid.Empty;
		private string             m_Description                   = null;
		/// <summary>
		/// No initializer, so ChildOrder stays 0.0 until RefreshMember assigns it.
		/// </summary>
		private double             m_ChildOrder;
		private System.Guid        m_IDReportingBookFolderType     = System.Guid.Empty;
		private string             m_Name                          = null;
		private System.Guid         m_IDProjectDescSharedString     = System.Guid.Empty;
			
		#endregion

		#region constructor

		internal ReportingBookFolderHistory(DataObjectBase Parent): 
			base(Parent)
		{
		}

		#endregion

		#region abstract method overrides (for DataObjectBase)

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID  = DWConvertion.ToGuid(dr["ID"]);

			// A NULL parent folder column becomes Guid.Empty, so a folder with no parent reads as
			// Guid.Empty rather than raising an error.
			if (!(dr["IDReportingParentBookFolder"] is System.DBNull))
				this.m_IDReportingParentBookFolder  = DWConvertion.ToGuid(dr["IDReportingParentBookFolder"]);
			else
				this.m_IDReportingParentBookFolder  = System.Guid.Empty;

			this.m_IDReporting  = DWConvertion.ToGuid(dr["IDReporting"]);

			if (!(dr["IDProjectNameSharedString"] is System.DBNull))
				this.m_IDProjectNameSharedString  = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			else
				this.m_IDProjectNameSharedString  = System.Guid.Empty;

			if (!(dr["Description"] is System.DBNull))
				this.m_Description  = (string) dr["Description"];
			else
				this.m_Description  = null;

			this.m_ChildOrder  = System.Convert.ToDouble(dr["ChildOrder"]);
			this.m_IDReportingBookFolderType  = DWConvertion.ToGuid(dr["IDReportingBookFolderType"]);

			// Name may be NULL in this row and then reads as null, unlike ReportingBookHistory,
			// where Name is cast directly.
			if (!(dr["Name"] is System.DBNull))
				this.m_Name  = (string) dr["Name"];
			else
				this.m_Name  = null;

			if (!(dr["IDProjectDescSharedString"] is System.DBNull))
				this.m_IDProjectDescSharedString  = DWConvertion.ToGuid(dr["IDProjectDescSharedString"]);
			else
				this.m_IDProjectDescSharedString  = System.Guid.Empty;

																	
		}

		#endregion

		#region public methods and properties

		/// <summary>
		/// Like every getter here, it loads the members on first access when Loaded is false and
		/// then returns the field unchanged; none of them writes back.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_ID;
			}
		}
		public System.Guid IDReportingParentBookFolder
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDReportingParentBookFolder;
			}
		}
		public System.Guid IDReporting
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDReporting;
			}
		}
		public System.Guid IDProjectNameSharedString
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDProjectNameSharedString;
			}
		}
		public string Description
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_Description;
			}
		}
		public double ChildOrder
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_ChildOrder;
			}
		}
		public System.Guid IDReportingBookFolderType
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDReportingBookFolderType;
			}
		}
		public string Name
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_Name;
			}
		}
		public System.Guid IDProjectDescSharedString
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDProjectDescSharedString;
			}
		}
		#endregion
	}
}
