// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingBookFolder</c> represents a ReportingBookFolder.
	/// </summary>
	public partial class ReportingBookFolder : DataObjectBase
	{
		/// <summary>
		/// Same constant layout as ReportingBook: ObjectName returns CLASSNAME, ObjectType returns
		/// OBJECT_TYPE and IsSsoMember returns OBJECTGROUP_SSO.
		/// </summary>
		internal const string CLASSNAME = "ReportingBookFolder";
		internal const string OBJECT_TYPE = "ReportingBookFolder";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Nine column names used by DataMembers, UpdateMember and the Property_ accessors;
		/// RefreshMember repeats them as string literals.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGPARENTBOOKFOLDER = "IDReportingParentBookFolder";
		internal const string MEMBER_IDREPORTING = "IDReporting";
		internal const string MEMBER_IDPROJECTNAMESHAREDSTRING = "IDProjectNameSharedString";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_CHILDORDER = "ChildOrder";
		internal const string MEMBER_IDREPORTINGBOOKFOLDERTYPE = "IDReportingBookFolderType";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_IDPROJECTDESCSHAREDSTRING = "IDProjectDescSharedString";

		private Guid m_ID;
		private Guid m_IDReportingParentBookFolder;
		private Guid m_IDReporting;
		private Guid m_IDProjectNameSharedString;
		private string m_Description;
		private double m_ChildOrder;
		private Guid m_IDReportingBookFolderType;
		/// <summary>
		/// Initialised to an empty string, yet Clear and a DBNull Name column set it to null, which
		/// IdentificationName then returns.
		/// </summary>
		private string m_Name = "";
		private Guid m_IDProjectDescSharedString;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingParentBookFolder
		{
			get { return MEMBER_IDREPORTINGPARENTBOOKFOLDER; }
		}

		public static string Property_IDReporting
		{
			get { return MEMBER_IDREPORTING; }
		}

		public static string Property_IDProjectNameSharedString
		{
			get { return MEMBER_IDPROJECTNAMESHAREDSTRING; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_ChildOrder
		{
			get { return MEMBER_CHILDORDER; }
		}

		public static string Property_IDReportingBookFolderType
		{
			get { return MEMBER_IDREPORTINGBOOKFOLDERTYPE; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_IDProjectDescSharedString
		{
			get { return MEMBER_IDPROJECTDESCSHAREDSTRING; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Returns a fresh collection of the nine column names on each call, in field order, so
			// a caller may modify it.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGPARENTBOOKFOLDER, MEMBER_IDREPORTING, MEMBER_IDPROJECTNAMESHAREDSTRING, MEMBER_DESCRIPTION, MEMBER_CHILDORDER, MEMBER_IDREPORTINGBOOKFOLDERTYPE, MEMBER_NAME, MEMBER_IDPROJECTDESCSHAREDSTRING};
		}

		protected internal ReportingBookFolder(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Returns m_ID, the key that ReportingBookFolderUserPermissions tests against Guid.Empty
		/// before building its collection.
		/// </summary>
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

		/// <summary>
		/// Returns true, as ReportingBook does; the base class decides how that flag is used.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
			// OnAccess runs before m_Name is read, as in the member getters.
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
			// Resets the base state first, then every field but m_ID: Guids become Guid.Empty, the
			// two strings null and ChildOrder 0.0.
			base.Clear();
			m_IDReportingParentBookFolder = default(Guid);
			m_IDReporting = default(Guid);
			m_IDProjectNameSharedString = default(Guid);
			m_Description = default(string);
			m_ChildOrder = default(double);
			m_IDReportingBookFolderType = default(Guid);
			m_Name = default(string);
			m_IDProjectDescSharedString = default(Guid);
		}

		/// <summary>
		/// The six Guid columns go through DWConvertion.ToGuid; Description and Name become null on
		/// DBNull and otherwise take ToString; ChildOrder becomes 0.0 on DBNull, so a row with
		/// ChildOrder 2.5 gives 2.5 and a DBNull row gives 0.0. A column absent from the row makes
		/// the DataRow indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingParentBookFolder = DWConvertion.ToGuid(dr["IDReportingParentBookFolder"]);
			this.m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			this.m_IDProjectNameSharedString = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_ChildOrder = dr["ChildOrder"] is DBNull ? 0.0 : Convert.ToDouble(dr["ChildOrder"]);
			this.m_IDReportingBookFolderType = DWConvertion.ToGuid(dr["IDReportingBookFolderType"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_IDProjectDescSharedString = DWConvertion.ToGuid(dr["IDProjectDescSharedString"]);
		}

		/// <summary>
		/// Places each field at the index dt gives its column, so arr must have an entry per column
		/// of dt; a column missing from dt yields IndexOf -1 and an IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPARENTBOOKFOLDER)] = m_IDReportingParentBookFolder;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTNAMESHAREDSTRING)] = m_IDProjectNameSharedString;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = m_ChildOrder;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOKFOLDERTYPE)] = m_IDReportingBookFolderType;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTDESCSHAREDSTRING)] = m_IDProjectDescSharedString;
		}

		/// <summary>
		/// Persists this folder alone: Update runs only for a valid folder that is checked out or
		/// new, and only its failure returns false; every other case returns true without calling
		/// Update.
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
		/// Plain read of m_ID with no OnAccess call, unlike the other member getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ReportingBookFolders Parent
		{
			get
			{
				OnAccess();
				// Cast to ReportingBookFolders; an owner of another collection type throws
				// InvalidCastException here.
				return (ReportingBookFolders)(m_Parent);
			}
		}

		public ReportingBookFolderHistories History
		{
			get
			{
				// Creates a new ReportingBookFolderHistories from the root's factory on every
				// read, scoped by the root and this folder.
				return this.Root().Factory.CreateReportingBookFolderHistories(this.Root(), this);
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
				// The setters here share ReportingBook's steps: an optional OnAccess governed by
				// the root's AllowSetterToRefreshMember, then a write plus SetChanged only when
				// CanChange(true) returns true.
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

		/// <summary>
		/// Setting IDReporting directly changes the object the Reporting property resolves on its
		/// next read.
		/// </summary>
		public Guid IDReporting
		{
			get
			{
				OnAccess();
				return m_IDReporting;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReporting = value;
					SetChanged();
				}
			}
		}

		public Reporting Reporting
		{
			get
			{
				// The object-valued lookups in this class work alike: they skip OnAccess, return
				// null for Guid.Empty, prefer a cached object of the expected type, and otherwise
				// initialise a new collection with a null parent, this folder's read-only flag and
				// a filter on ID with the Guid upper-cased, then index it by that Guid.
				if (m_IDReporting != System.Guid.Empty)
				{
					// A cached object of another type under the same Guid is not returned; the
					// code falls through to the filtered collection instead.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReporting);
					if (ic is Reporting)
					{
						return (Reporting)ic;
					}
					Reportings parent = this.Root().Factory.CreateReportings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReporting.ToString().ToUpper() + @"'");
					return parent[m_IDReporting];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// The object setters clear the link to Guid.Empty on null, throw
					// InconsistentMemberPropertyException when the value belongs to a different
					// root, and otherwise copy its Identification; SetChanged follows in both
					// non-throwing cases.
					if (value == null)
					{
						this.m_IDReporting = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReporting = value.Identification();
					}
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

		/// <summary>
		/// Resolves IDProjectNameSharedString to a ProjectSharedString by the cache-then-collection
		/// lookup used for Reporting.
		/// </summary>
		public ProjectSharedString ProjectNameSharedString
		{
			get
			{
				if (m_IDProjectNameSharedString != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectNameSharedString);
					if (ic is ProjectSharedString)
					{
						return (ProjectSharedString)ic;
					}
					ProjectSharedStrings parent = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectNameSharedString.ToString().ToUpper() + @"'");
					return parent[m_IDProjectNameSharedString];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectNameSharedString = System.Guid.Empty;
					}
					else
					{
						// The root check runs before the field is written, so a throw leaves
						// m_IDProjectNameSharedString unchanged and SetChanged is not reached.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectNameSharedString = value.Identification();
					}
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

		public Guid IDReportingBookFolderType
		{
			get
			{
				OnAccess();
				return m_IDReportingBookFolderType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingBookFolderType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// IDReportingBookFolderType and this property share one field, so writing either one
		/// changes what the other returns.
		/// </summary>
		public ReportingBookFolderType ReportingBookFolderType
		{
			get
			{
				if (m_IDReportingBookFolderType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingBookFolderType);
					if (ic is ReportingBookFolderType)
					{
						return (ReportingBookFolderType)ic;
					}
					ReportingBookFolderTypes parent = this.Root().Factory.CreateReportingBookFolderTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingBookFolderType.ToString().ToUpper() + @"'");
					return parent[m_IDReportingBookFolderType];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDReportingBookFolderType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingBookFolderType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Name is a plain string member; MakeNameUnique returns false for this type and the setter
		/// does no check of its own on the value.
		/// </summary>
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
		/// Reads and writes m_IDProjectDescSharedString, the same field as the
		/// IDProjectDescSharedString property; both the name and description links resolve to
		/// ProjectSharedString objects.
		/// </summary>
		public ProjectSharedString ProjectDescSharedString
		{
			get
			{
				if (m_IDProjectDescSharedString != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectDescSharedString);
					if (ic is ProjectSharedString)
					{
						return (ProjectSharedString)ic;
					}
					ProjectSharedStrings parent = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectDescSharedString.ToString().ToUpper() + @"'");
					return parent[m_IDProjectDescSharedString];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectDescSharedString = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectDescSharedString = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public ReportingBookFolderUserPermissions ReportingBookFolderUserPermissions
		{
			get
			{
				// Null while the folder's ID is Guid.Empty; otherwise a new collection owned by
				// this folder, filtered on IDReportingBookFolder with the upper-case ID, and given
				// !IsNew, so for a new folder that argument is false.
				ReportingBookFolderUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookFolderUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingBookFolder='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
