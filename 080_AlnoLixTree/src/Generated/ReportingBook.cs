// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingBook</c> represents a ReportingBook.
	/// </summary>
	public partial class ReportingBook : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text but feed different members: the static
		/// ObjectName returns CLASSNAME, while the ObjectType override returns OBJECT_TYPE;
		/// OBJECTGROUP_SSO is what IsSsoMember reports.
		/// </summary>
		internal const string CLASSNAME = "ReportingBook";
		internal const string OBJECT_TYPE = "ReportingBook";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names of the book's table; DataMembers, UpdateMember and the Property_ accessors
		/// use these constants, while RefreshMember spells the same names as literals, so a renamed
		/// column has to be changed in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGPARENTBOOKFOLDER = "IDReportingParentBookFolder";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDPROJECTNAMESHAREDSTRING = "IDProjectNameSharedString";
		internal const string MEMBER_CHILDORDER = "ChildOrder";
		internal const string MEMBER_ISPRINTABLE = "IsPrintable";
		internal const string MEMBER_ISSCHEDULABLE = "IsSchedulable";
		internal const string MEMBER_EDITMODE = "EditMode";
		internal const string MEMBER_XMLSETTINGS = "XMLSettings";
		internal const string MEMBER_IDXMLSETTINGSDEFINITION = "IDXMLSettingsDefinition";
		internal const string MEMBER_XMLTOC = "XMLToc";
		internal const string MEMBER_IDXMLTOCDEFINITION = "IDXMLTocDefinition";
		internal const string MEMBER_XMLPAGESETTINGS = "XMLPageSettings";
		internal const string MEMBER_IDXMLPAGESETTINGSDEFINITION = "IDXMLPageSettingsDefinition";
		internal const string MEMBER_ISDYNAMIC = "IsDynamic";
		internal const string MEMBER_REPORTLAYOUTMODE = "ReportLayoutMode";
		internal const string MEMBER_IDREPORTINGBOOKTYPE = "IDReportingBookType";
		internal const string MEMBER_IDPROJECTDESCSHAREDSTRING = "IDProjectDescSharedString";
		internal const string MEMBER_REPORTINGBOOKTYPEID = "ReportingBookTypeID";

		/// <summary>
		/// One field per column, filled by RefreshMember and written back by UpdateMember; m_ID is
		/// the object's identity and is left untouched by Clear.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDReportingParentBookFolder;
		/// <summary>
		/// Starts as an empty string, but Clear and a DBNull Name column both set it to null, so
		/// IdentificationName can return null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private Guid m_IDProjectNameSharedString;
		private double m_ChildOrder;
		private bool m_IsPrintable;
		private bool m_IsSchedulable;
		private int m_EditMode;
		private string m_XMLSettings;
		private Guid m_IDXMLSettingsDefinition;
		private string m_XMLToc;
		private Guid m_IDXMLTocDefinition;
		private string m_XMLPageSettings;
		private Guid m_IDXMLPageSettingsDefinition;
		private bool m_IsDynamic;
		private int m_ReportLayoutMode;
		private Guid m_IDReportingBookType;
		private Guid m_IDProjectDescSharedString;
		private Guid m_ReportingBookTypeID;

		/// <summary>
		/// The static Property_ accessors expose the column names to code outside the assembly,
		/// which cannot see the internal MEMBER_ constants.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingParentBookFolder
		{
			get { return MEMBER_IDREPORTINGPARENTBOOKFOLDER; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDProjectNameSharedString
		{
			get { return MEMBER_IDPROJECTNAMESHAREDSTRING; }
		}

		public static string Property_ChildOrder
		{
			get { return MEMBER_CHILDORDER; }
		}

		public static string Property_IsPrintable
		{
			get { return MEMBER_ISPRINTABLE; }
		}

		public static string Property_IsSchedulable
		{
			get { return MEMBER_ISSCHEDULABLE; }
		}

		public static string Property_EditMode
		{
			get { return MEMBER_EDITMODE; }
		}

		public static string Property_XMLSettings
		{
			get { return MEMBER_XMLSETTINGS; }
		}

		public static string Property_IDXMLSettingsDefinition
		{
			get { return MEMBER_IDXMLSETTINGSDEFINITION; }
		}

		public static string Property_XMLToc
		{
			get { return MEMBER_XMLTOC; }
		}

		public static string Property_IDXMLTocDefinition
		{
			get { return MEMBER_IDXMLTOCDEFINITION; }
		}

		public static string Property_XMLPageSettings
		{
			get { return MEMBER_XMLPAGESETTINGS; }
		}

		public static string Property_IDXMLPageSettingsDefinition
		{
			get { return MEMBER_IDXMLPAGESETTINGSDEFINITION; }
		}

		public static string Property_IsDynamic
		{
			get { return MEMBER_ISDYNAMIC; }
		}

		public static string Property_ReportLayoutMode
		{
			get { return MEMBER_REPORTLAYOUTMODE; }
		}

		public static string Property_IDReportingBookType
		{
			get { return MEMBER_IDREPORTINGBOOKTYPE; }
		}

		public static string Property_IDProjectDescSharedString
		{
			get { return MEMBER_IDPROJECTDESCSHAREDSTRING; }
		}

		public static string Property_ReportingBookTypeID
		{
			get { return MEMBER_REPORTINGBOOKTYPEID; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Builds a new collection of all twenty column names on each call, in field order, so
			// a caller can change the result without touching any shared list.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGPARENTBOOKFOLDER, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDPROJECTNAMESHAREDSTRING, MEMBER_CHILDORDER, MEMBER_ISPRINTABLE, MEMBER_ISSCHEDULABLE, MEMBER_EDITMODE, MEMBER_XMLSETTINGS, MEMBER_IDXMLSETTINGSDEFINITION, MEMBER_XMLTOC, MEMBER_IDXMLTOCDEFINITION, MEMBER_XMLPAGESETTINGS, MEMBER_IDXMLPAGESETTINGSDEFINITION, MEMBER_ISDYNAMIC, MEMBER_REPORTLAYOUTMODE, MEMBER_IDREPORTINGBOOKTYPE, MEMBER_IDPROJECTDESCSHAREDSTRING, MEMBER_REPORTINGBOOKTYPEID};
		}

		/// <summary>
		/// Only passes the owning collection and the read-only flag to DataObjectBase; the fields
		/// stay at their defaults until RefreshMember or the setters fill them.
		/// </summary>
		protected internal ReportingBook(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Sets the identity directly, without the CanChange check or SetChanged call that the
		/// property setters make.
		/// </summary>
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}

		/// <summary>
		/// Names the column that holds the identity, matching the field that Identification
		/// returns.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <summary>
		/// Returns the constant OBJECTGROUP_SSO, which is false for this type.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Runs OnAccess first, like the member getters, and returns m_Name, which may be null
		/// after Clear or after a DBNull row.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}

		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// Static, so a caller can get the class name without an instance; it returns CLASSNAME.
		/// </summary>
		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Runs the base reset first, then sets every member except m_ID to its type default: Guids
		/// to Guid.Empty, strings to null, ChildOrder to 0.0, flags to false and ints to 0.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReportingParentBookFolder = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDProjectNameSharedString = default(Guid);
			m_ChildOrder = default(double);
			m_IsPrintable = default(bool);
			m_IsSchedulable = default(bool);
			m_EditMode = default(int);
			m_XMLSettings = default(string);
			m_IDXMLSettingsDefinition = default(Guid);
			m_XMLToc = default(string);
			m_IDXMLTocDefinition = default(Guid);
			m_XMLPageSettings = default(string);
			m_IDXMLPageSettingsDefinition = default(Guid);
			m_IsDynamic = default(bool);
			m_ReportLayoutMode = default(int);
			m_IDReportingBookType = default(Guid);
			m_IDProjectDescSharedString = default(Guid);
			m_ReportingBookTypeID = default(Guid);
		}

		/// <summary>
		/// Reads one row in the same order as DataMembers. Guid columns go through
		/// DWConvertion.ToGuid; every other column maps DBNull to a default before converting:
		/// strings to null, ChildOrder to 0.0, booleans to false, EditMode and ReportLayoutMode to
		/// 0. For example, a row whose IsPrintable is DBNull and whose EditMode holds 3 gives
		/// m_IsPrintable false and m_EditMode 3. A column missing from the row makes the DataRow
		/// indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingParentBookFolder = DWConvertion.ToGuid(dr["IDReportingParentBookFolder"]);
			// Name, like the other text columns, takes the value's ToString result, so a
			// non-string column still loads as text.
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDProjectNameSharedString = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			this.m_ChildOrder = dr["ChildOrder"] is DBNull ? 0.0 : Convert.ToDouble(dr["ChildOrder"]);
			this.m_IsPrintable = dr["IsPrintable"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsPrintable"]);
			this.m_IsSchedulable = dr["IsSchedulable"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsSchedulable"]);
			// Convert.ToInt32 rounds a non-integral numeric value and throws OverflowException
			// when the value is outside the int range.
			this.m_EditMode = dr["EditMode"] is DBNull ? 0 : Convert.ToInt32(dr["EditMode"]);
			this.m_XMLSettings = dr["XMLSettings"] is DBNull ? null : dr["XMLSettings"].ToString();
			this.m_IDXMLSettingsDefinition = DWConvertion.ToGuid(dr["IDXMLSettingsDefinition"]);
			this.m_XMLToc = dr["XMLToc"] is DBNull ? null : dr["XMLToc"].ToString();
			this.m_IDXMLTocDefinition = DWConvertion.ToGuid(dr["IDXMLTocDefinition"]);
			this.m_XMLPageSettings = dr["XMLPageSettings"] is DBNull ? null : dr["XMLPageSettings"].ToString();
			this.m_IDXMLPageSettingsDefinition = DWConvertion.ToGuid(dr["IDXMLPageSettingsDefinition"]);
			this.m_IsDynamic = dr["IsDynamic"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsDynamic"]);
			this.m_ReportLayoutMode = dr["ReportLayoutMode"] is DBNull ? 0 : Convert.ToInt32(dr["ReportLayoutMode"]);
			this.m_IDReportingBookType = DWConvertion.ToGuid(dr["IDReportingBookType"]);
			this.m_IDProjectDescSharedString = DWConvertion.ToGuid(dr["IDProjectDescSharedString"]);
			this.m_ReportingBookTypeID = DWConvertion.ToGuid(dr["ReportingBookTypeID"]);
		}

		/// <summary>
		/// Writes each field into the slot of arr that matches its column's position in dt, so arr
		/// must have an entry for every column of dt. DataColumnCollection.IndexOf returns -1 for a
		/// name dt lacks, and arr[-1] throws IndexOutOfRangeException. Null strings are stored as
		/// null references here.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPARENTBOOKFOLDER)] = m_IDReportingParentBookFolder;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTNAMESHAREDSTRING)] = m_IDProjectNameSharedString;
			arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = m_ChildOrder;
			arr[dt.Columns.IndexOf(MEMBER_ISPRINTABLE)] = m_IsPrintable;
			arr[dt.Columns.IndexOf(MEMBER_ISSCHEDULABLE)] = m_IsSchedulable;
			arr[dt.Columns.IndexOf(MEMBER_EDITMODE)] = m_EditMode;
			arr[dt.Columns.IndexOf(MEMBER_XMLSETTINGS)] = m_XMLSettings;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLSETTINGSDEFINITION)] = m_IDXMLSettingsDefinition;
			arr[dt.Columns.IndexOf(MEMBER_XMLTOC)] = m_XMLToc;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLTOCDEFINITION)] = m_IDXMLTocDefinition;
			arr[dt.Columns.IndexOf(MEMBER_XMLPAGESETTINGS)] = m_XMLPageSettings;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLPAGESETTINGSDEFINITION)] = m_IDXMLPageSettingsDefinition;
			arr[dt.Columns.IndexOf(MEMBER_ISDYNAMIC)] = m_IsDynamic;
			arr[dt.Columns.IndexOf(MEMBER_REPORTLAYOUTMODE)] = m_ReportLayoutMode;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOKTYPE)] = m_IDReportingBookType;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTDESCSHAREDSTRING)] = m_IDProjectDescSharedString;
			arr[dt.Columns.IndexOf(MEMBER_REPORTINGBOOKTYPEID)] = m_ReportingBookTypeID;
		}

		/// <summary>
		/// Saves only this object and touches no child collection itself: when IsValid holds and
		/// the book is checked out or new, it calls Update and returns false if that fails. Invalid
		/// books and existing books that are not checked out are skipped and count as success,
		/// returning true.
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

		/// <summary>
		/// Returns m_ID without calling OnAccess, unlike the other member getters, so reading it
		/// has none of that call's side effects.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ReportingBooks Parent
		{
			get
			{
				OnAccess();
				// The cast requires the owning collection to be a ReportingBooks; any other
				// collection type in m_Parent makes it throw InvalidCastException.
				return (ReportingBooks)(m_Parent);
			}
		}

		public ReportingBookHistories History
		{
			get
			{
				// Asks the root's factory for a new history collection on every read, passing the
				// root and this book; the result is not kept in the object.
				return this.Root().Factory.CreateReportingBookHistories(this.Root(), this);
			}
		}

		public Guid IDReportingParentBookFolder
		{
			get
			{
				OnAccess();
				return m_IDReportingParentBookFolder;
			}
			set
			{
				// Every plain setter below follows these steps: OnAccess runs only when the root's
				// AllowSetterToRefreshMember is set, then the field is written and SetChanged is
				// called only if CanChange(true) returns true; otherwise the assignment leaves the
				// field as it was.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingParentBookFolder = value;
					SetChanged();
				}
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
				if ((CanChange(true)))
				{
					this.m_Name = value;
					SetChanged();
				}
			}
		}

		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Description = value;
					SetChanged();
				}
			}
		}

		public Guid IDProjectNameSharedString
		{
			get
			{
				OnAccess();
				return m_IDProjectNameSharedString;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectNameSharedString = value;
					SetChanged();
				}
			}
		}

		public double ChildOrder
		{
			get
			{
				OnAccess();
				return m_ChildOrder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ChildOrder = value;
					SetChanged();
				}
			}
		}

		public bool IsPrintable
		{
			get
			{
				OnAccess();
				return m_IsPrintable;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsPrintable = value;
					SetChanged();
				}
			}
		}

		public bool IsSchedulable
		{
			get
			{
				OnAccess();
				return m_IsSchedulable;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsSchedulable = value;
					SetChanged();
				}
			}
		}

		public int EditMode
		{
			get
			{
				OnAccess();
				return m_EditMode;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_EditMode = value;
					SetChanged();
				}
			}
		}

		public string XMLSettings
		{
			get
			{
				OnAccess();
				return m_XMLSettings;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLSettings = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLSettingsDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLSettingsDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLSettingsDefinition = value;
					SetChanged();
				}
			}
		}

		public string XMLToc
		{
			get
			{
				OnAccess();
				return m_XMLToc;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLToc = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLTocDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLTocDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLTocDefinition = value;
					SetChanged();
				}
			}
		}

		public string XMLPageSettings
		{
			get
			{
				OnAccess();
				return m_XMLPageSettings;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLPageSettings = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLPageSettingsDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLPageSettingsDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLPageSettingsDefinition = value;
					SetChanged();
				}
			}
		}

		public bool IsDynamic
		{
			get
			{
				OnAccess();
				return m_IsDynamic;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsDynamic = value;
					SetChanged();
				}
			}
		}

		public int ReportLayoutMode
		{
			get
			{
				OnAccess();
				return m_ReportLayoutMode;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ReportLayoutMode = value;
					SetChanged();
				}
			}
		}

		public Guid IDReportingBookType
		{
			get
			{
				OnAccess();
				return m_IDReportingBookType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingBookType = value;
					SetChanged();
				}
			}
		}

		public ReportingBookType ReportingBookType
		{
			get
			{
				// Resolves the reference from the stored Guid without calling OnAccess: Guid.Empty
				// gives null; an object of the right type in the root's cache is returned as is;
				// otherwise a fresh ReportingBookTypes collection is initialised with a filter on
				// that ID and indexed by it.
				if (m_IDReportingBookType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingBookType);
					if (ic is ReportingBookType)
					{
						return (ReportingBookType)ic;
					}
					ReportingBookTypes parent = this.Root().Factory.CreateReportingBookTypes(null, this.IsReadOnly);
					// The filter text is WC_PREFIX followed by ID='...' with the Guid in upper
					// case; Guid.ToString gives lowercase hex digits by default, so an ID ending
					// in ab appears in the filter as AB.
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingBookType.ToString().ToUpper() + @"'");
					return parent[m_IDReportingBookType];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Inside the CanChange gate, null clears the link to Guid.Empty; a book type from
				// another root throws InconsistentMemberPropertyException with both roots' CosID
				// before anything is written; otherwise the type's Identification is stored.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDReportingBookType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingBookType = value.Identification();
					}
					// SetChanged runs for a null assignment too, so clearing the link also marks
					// the book as changed.
					SetChanged();
				}
			}
		}

		public Guid IDProjectDescSharedString
		{
			get
			{
				OnAccess();
				return m_IDProjectDescSharedString;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectDescSharedString = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// ReportingBookTypeID is a column of its own, separate from IDReportingBookType; the
		/// ReportingBookType property reads and writes only IDReportingBookType, so setting one
		/// leaves the other unchanged.
		/// </summary>
		public Guid ReportingBookTypeID
		{
			get
			{
				OnAccess();
				return m_ReportingBookTypeID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ReportingBookTypeID = value;
					SetChanged();
				}
			}
		}

		public ReportingBookReportActions ReportingBookReportActions
		{
			get
			{
				ReportingBookReportActions collection = null;
				// Each child-collection property below builds a new collection on every read and
				// returns null while the book's ID is still Guid.Empty. The collection gets this
				// book as parent, a filter on IDReportingBook with the upper-case ID, and !IsNew
				// as the second Init argument, so a new book passes false.
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookReportActions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingBook='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookReports ReportingBookReports
		{
			get
			{
				ReportingBookReports collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookReports(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingBook='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookRolePermissions ReportingBookRolePermissions
		{
			get
			{
				ReportingBookRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingBook='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingSchedules ReportingSchedules
		{
			get
			{
				ReportingSchedules collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingSchedules(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingBook='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
