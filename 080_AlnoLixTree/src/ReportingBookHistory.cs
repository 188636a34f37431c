/*
 * Represents one stamped historical version of a reporting book row, with its parent folder,
 * naming, print and schedule flags, edit and layout modes, and three XML blocks each paired with a
 * definition ID. RefreshMember copies a DataRow into private fields, mapping DBNull in nullable
 * columns to null or Guid.Empty, while required columns are converted or cast directly with no
 * DBNull test. Public getters are read-only and call the inherited GetMembers when Loaded is false
 * before returning a field, so values other than the defaults appear only after a row has been
 * loaded.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ReportingBookHistory : HistoryBase
	{
		#region Member variables

		private System.Guid       m_ID                             = System.Guid.Empty;
		private System.Guid        m_IDReportingParentBookFolder    = System.Guid.Empty;
		private string             m_Name                           = null;
		private string             m_Description                    = null;
		private System.Guid         m_IDProjectNameSharedString      = System.Guid.Empty;
		/// <summary>
		/// ChildOrder and EditMode have no initializer and start at 0 until RefreshMember sets
		/// them; ReportLayoutMode uses default(int), also 0, and the other fields start at
		/// Guid.Empty, null or false.
		/// </summary>
		private double             m_ChildOrder;
		private bool               m_IsPrintable                    = default(bool);
		private bool               m_IsSchedulable                  = default(bool);
		private int                m_EditMode;
		private string             m_XMLSettings                    = null;
		private System.Guid         m_IDXMLSettingsDefinition        = System.Guid.Empty;
		private string             m_XMLToc                         = null;
		private System.Guid         m_IDXMLTocDefinition             = System.Guid.Empty;
		private string             m_XMLPageSettings                = null;
		private System.Guid         m_IDXMLPageSettingsDefinition    = System.Guid.Empty;
		private bool               m_IsDynamic                      = default(bool);
		private int                m_ReportLayoutMode               = default(int);
		private System.Guid         m_IDReportingBookType            = System.Guid.Empty;
		private System.Guid         m_IDProjectDescSharedString      = System.Guid.Empty;
			
		#endregion

		#region constructor

		internal ReportingBookHistory(DataObjectBase Parent): 
			base(Parent)
		{
		}

		#endregion

		#region abstract method overrides (for DataObjectBase)

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID  = DWConvertion.ToGuid(dr["ID"]);
			// The parent folder ID is converted with no DBNull test, so this column is not handled
			// as nullable here, unlike in ReportingBookFolderHistory where a NULL parent becomes
			// Guid.Empty.
			this.m_IDReportingParentBookFolder  = DWConvertion.ToGuid(dr["IDReportingParentBookFolder"]);
			// Direct cast: a DBNull Name throws InvalidCastException, so every row read here must
			// carry a non-null Name.
			this.m_Name  = (string) dr["Name"];

			if (!(dr["Description"] is System.DBNull))
				this.m_Description  = (string) dr["Description"];
			else
				this.m_Description  = null;

			if (!(dr["IDProjectNameSharedString"] is System.DBNull))
				this.m_IDProjectNameSharedString  = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			else
				this.m_IDProjectNameSharedString  = System.Guid.Empty;

			this.m_ChildOrder  = System.Convert.ToDouble(dr["ChildOrder"]);
			this.m_IsPrintable  = DWConvertion.ToBoolean(dr["IsPrintable"]);
			this.m_IsSchedulable  = DWConvertion.ToBoolean(dr["IsSchedulable"]);
			this.m_EditMode  = System.Convert.ToInt32(dr["EditMode"]);

			// The three XML text columns (settings, table of contents, page settings) each come
			// with a definition ID column, and each text and each ID is tested for DBNull on its
			// own, so a row can yield XML text with a Guid.Empty definition ID or the reverse.
			if (!(dr["XMLSettings"] is System.DBNull))
				this.m_XMLSettings  = (string) dr["XMLSettings"];
			else
				this.m_XMLSettings  = null;

			if (!(dr["IDXMLSettingsDefinition"] is System.DBNull))
				this.m_IDXMLSettingsDefinition  = DWConvertion.ToGuid(dr["IDXMLSettingsDefinition"]);
			else
				this.m_IDXMLSettingsDefinition  = System.Guid.Empty;

			if (!(dr["XMLToc"] is System.DBNull))
				this.m_XMLToc  = (string) dr["XMLToc"];
			else
				this.m_XMLToc  = null;

			if (!(dr["IDXMLTocDefinition"] is System.DBNull))
				this.m_IDXMLTocDefinition  = DWConvertion.ToGuid(dr["IDXMLTocDefinition"]);
			else
				this.m_IDXMLTocDefinition  = System.Guid.Empty;

			if (!(dr["XMLPageSettings"] is System.DBNull))
				this.m_XMLPageSettings  = (string) dr["XMLPageSettings"];
			else
				this.m_XMLPageSettings  = null;

			if (!(dr["IDXMLPageSettingsDefinition"] is System.DBNull))
				this.m_IDXMLPageSettingsDefinition  = DWConvertion.ToGuid(dr["IDXMLPageSettingsDefinition"]);
			else
				this.m_IDXMLPageSettingsDefinition  = System.Guid.Empty;

			// IsDynamic, ReportLayoutMode and IDReportingBookType are read with no DBNull test;
			// only IDProjectDescSharedString after them is treated as nullable.
			this.m_IsDynamic  = DWConvertion.ToBoolean(dr["IsDynamic"]);
			this.m_ReportLayoutMode  = System.Convert.ToInt32(dr["ReportLayoutMode"]);
			this.m_IDReportingBookType  = DWConvertion.ToGuid(dr["IDReportingBookType"]);

			if (!(dr["IDProjectDescSharedString"] is System.DBNull))
				this.m_IDProjectDescSharedString  = DWConvertion.ToGuid(dr["IDProjectDescSharedString"]);
			else
				this.m_IDProjectDescSharedString  = System.Guid.Empty;

																	
		}

		#endregion

		#region public methods and properties

		/// <summary>
		/// Each getter calls the inherited GetMembers first when Loaded is false, then returns the
		/// field as RefreshMember left it; none of them writes back.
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
		/// <summary>
		/// Not null after a RefreshMember that completes, since the Name cast rejects DBNull;
		/// Description below can be null.
		/// </summary>
		public string Name
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_Name;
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
		public System.Guid IDProjectNameSharedString
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDProjectNameSharedString;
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
		public bool IsPrintable
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IsPrintable;
			}
		}
		public bool IsSchedulable
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IsSchedulable;
			}
		}
		public int EditMode
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_EditMode;
			}
		}
		/// <summary>
		/// Returns the raw XML text as stored, or null; nothing here parses it or checks it against
		/// IDXMLSettingsDefinition.
		/// </summary>
		public string XMLSettings
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_XMLSettings;
			}
		}
		public System.Guid IDXMLSettingsDefinition
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDXMLSettingsDefinition;
			}
		}
		public string XMLToc
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_XMLToc;
			}
		}
		public System.Guid IDXMLTocDefinition
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDXMLTocDefinition;
			}
		}
		public string XMLPageSettings
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_XMLPageSettings;
			}
		}
		public System.Guid IDXMLPageSettingsDefinition
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDXMLPageSettingsDefinition;
			}
		}
		public bool IsDynamic
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IsDynamic;
			}
		}
		/// <summary>
		/// The raw integer from the row; no mapping to named modes is done here.
		/// </summary>
		public int ReportLayoutMode
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_ReportLayoutMode;
			}
		}
		public System.Guid IDReportingBookType
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDReportingBookType;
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
