// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingReport</c> represents a ReportingReport.
	/// </summary>
	public partial class ReportingReport : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text, returned by ObjectName and ObjectType.
		/// </summary>
		internal const string CLASSNAME = "ReportingReport";
		internal const string OBJECT_TYPE = "ReportingReport";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		/// <summary>
		/// The constant and the property are named ReportingReportTypeID, but the column text is
		/// IDReportingReportType.
		/// </summary>
		internal const string MEMBER_REPORTINGREPORTTYPEID = "IDReportingReportType";
		internal const string MEMBER_IDREPORTINGPARENTFOLDER = "IDReportingParentFolder";

		private Guid m_ID;
		private string m_Name = "";
		private Guid m_ReportingReportTypeID;
		private Guid m_IDReportingParentFolder;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_ReportingReportTypeID
		{
			get { return MEMBER_REPORTINGREPORTTYPEID; }
		}

		public static string Property_IDReportingParentFolder
		{
			get { return MEMBER_IDREPORTINGPARENTFOLDER; }
		}

		/// <summary>
		/// Returns a new collection of the four column names on each call.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_REPORTINGREPORTTYPEID, MEMBER_IDREPORTINGPARENTFOLDER};
		}

		protected internal ReportingReport(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		protected internal override void Clear()
		{
			// base.Clear runs first. m_ID is not reset, so Identification stays the same after
			// Clear.
			base.Clear();
			m_Name = default(string);
			m_ReportingReportTypeID = default(Guid);
			m_IDReportingParentFolder = default(Guid);
		}

		/// <summary>
		/// Guid columns go straight to DWConvertion.ToGuid, while a DBNull Name becomes null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_ReportingReportTypeID = DWConvertion.ToGuid(dr["IDReportingReportType"]);
			this.m_IDReportingParentFolder = DWConvertion.ToGuid(dr["IDReportingParentFolder"]);
		}

		/// <summary>
		/// The slot for each value is the column's index in dt, so a missing column gives -1 and
		/// throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_REPORTINGREPORTTYPEID)] = m_ReportingReportTypeID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPARENTFOLDER)] = m_IDReportingParentFolder;
		}

		/// <summary>
		/// Returns false only when a valid object that is checked out or new fails to Update. No
		/// child collection is walked here, and every other case returns true.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		public System.Guid ID
		{
			get
			{
				// Returns the field without calling OnAccess, unlike the other getters.
				return m_ID;
			}
		}

		public ReportingReports Parent
		{
			get
			{
				OnAccess();
				// Calls OnAccess, then casts the stored parent to ReportingReports.
				return (ReportingReports)(m_Parent);
			}
		}

		public ReportingReportHistories History
		{
			get
			{
				// Asks the factory for a new history collection on each access.
				return this.Root().Factory.CreateReportingReportHistories(this.Root(), this);
			}
		}

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange(true) is false the value is dropped without any error.
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		public Guid ReportingReportTypeID
		{
			get
			{
				OnAccess();
				return m_ReportingReportTypeID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ReportingReportTypeID = value;
					SetChanged();
				}
			}
		}

		public Guid IDReportingParentFolder
		{
			get
			{
				OnAccess();
				return m_IDReportingParentFolder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// The parent folder is kept only as a Guid; no folder object is looked up here.
				if ((CanChange(true)))
				{
					this.m_IDReportingParentFolder = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while Identification is Guid.Empty. Otherwise it builds a new collection on
		/// each access, with this object as parent, filtered on the IDReportingReport column.
		/// </summary>
		public ReportingBookReportActions ReportingBookReportActions
		{
			get
			{
				ReportingBookReportActions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookReportActions(this, this.IsReadOnly);
					// Guid.ToString gives lowercase hex, which is upper-cased for the filter. The
					// second argument is !IsNew, so it is false for an object that is not yet
					// stored.
					collection.Init(WC_PREFIX + @"IDReportingReport='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Follows the ReportingBookReportActions pattern: null for an empty ID, else a new
		/// collection filtered on this report's upper-cased ID.
		/// </summary>
		public ReportingBookReports ReportingBookReports
		{
			get
			{
				ReportingBookReports collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookReports(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingReport='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Follows the same pattern: a new collection per access, passing !IsNew as the second Init
		/// argument.
		/// </summary>
		public ReportingReportPrints ReportingReportPrints
		{
			get
			{
				ReportingReportPrints collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportPrints(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingReport='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Follows the same pattern with this object's read-only flag passed to the factory.
		/// </summary>
		public ReportingReportScripts ReportingReportScripts
		{
			get
			{
				ReportingReportScripts collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportScripts(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingReport='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Follows the same pattern; a caller that reads it twice gets two separate collections.
		/// </summary>
		public ReportingReportVariables ReportingReportVariables
		{
			get
			{
				ReportingReportVariables collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportVariables(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingReport='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
