// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingFolder</c> represents a ReportingFolder.
	/// </summary>
	public partial class ReportingFolder : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingFolder";
		internal const string OBJECT_TYPE = "ReportingFolder";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These are the column names. RefreshMember repeats them as literals and UpdateMember uses
		/// these constants, so a rename must be made in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGPARENTFOLDER = "IDReportingParentFolder";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_IDPROJECTLANGUAGE = "IDProjectLanguage";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDPROJECTNAMESHAREDSTRING = "IDProjectNameSharedString";
		internal const string MEMBER_IDREPORTING = "IDReporting";
		internal const string MEMBER_CHILDORDER = "ChildOrder";
		internal const string MEMBER_IDREPORTINGPOVAREABACKGROUND = "IDReportingPOVAreaBackground";
		internal const string MEMBER_ISADHOC = "IsAdhoc";
		internal const string MEMBER_ISLISTDEPENDENT = "IsListDependent";
		internal const string MEMBER_ISPRIVATE = "IsPrivate";
		internal const string MEMBER_ISTEMPLATE = "IsTemplate";
		internal const string MEMBER_IDREPORTINGFOLDERTYPE = "IDReportingFolderType";
		internal const string MEMBER_IDPROJECTCONTENT = "IDProjectContent";
		internal const string MEMBER_PROJECTCONTENTSTATE = "ProjectContentState";
		internal const string MEMBER_IDPROJECTDESCSHAREDSTRING = "IDProjectDescSharedString";
		internal const string MEMBER_REPORTINGFOLDERTYPEID = "ReportingFolderTypeID";

		/// <summary>
		/// m_ID is the identity, which Clear() keeps; the other Guids are keys where Guid.Empty
		/// means no reference, and m_Name starts as "" but can later become null.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDReportingParentFolder;
		private string m_Name = "";
		private Guid m_IDProjectLanguage;
		private string m_Description;
		private Guid m_IDProjectNameSharedString;
		private Guid m_IDReporting;
		/// <summary>
		/// This is a double; RefreshMember turns a DBNull cell into 0.0.
		/// </summary>
		private double m_ChildOrder;
		private Guid m_IDReportingPOVAreaBackground;
		private bool m_IsAdhoc;
		private bool m_IsListDependent;
		private bool m_IsPrivate;
		private bool m_IsTemplate;
		private Guid m_IDReportingFolderType;
		private Guid m_IDProjectContent;
		/// <summary>
		/// RefreshMember turns a DBNull cell into 0.
		/// </summary>
		private int m_ProjectContentState;
		private Guid m_IDProjectDescSharedString;
		/// <summary>
		/// ReportingFolderTypeID is a separate column from m_IDReportingFolderType. Only the latter
		/// has a navigation property, and setting one never changes the other.
		/// </summary>
		private Guid m_ReportingFolderTypeID;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingParentFolder
		{
			get { return MEMBER_IDREPORTINGPARENTFOLDER; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_IDProjectLanguage
		{
			get { return MEMBER_IDPROJECTLANGUAGE; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDProjectNameSharedString
		{
			get { return MEMBER_IDPROJECTNAMESHAREDSTRING; }
		}

		public static string Property_IDReporting
		{
			get { return MEMBER_IDREPORTING; }
		}

		public static string Property_ChildOrder
		{
			get { return MEMBER_CHILDORDER; }
		}

		public static string Property_IDReportingPOVAreaBackground
		{
			get { return MEMBER_IDREPORTINGPOVAREABACKGROUND; }
		}

		public static string Property_IsAdhoc
		{
			get { return MEMBER_ISADHOC; }
		}

		public static string Property_IsListDependent
		{
			get { return MEMBER_ISLISTDEPENDENT; }
		}

		public static string Property_IsPrivate
		{
			get { return MEMBER_ISPRIVATE; }
		}

		public static string Property_IsTemplate
		{
			get { return MEMBER_ISTEMPLATE; }
		}

		public static string Property_IDReportingFolderType
		{
			get { return MEMBER_IDREPORTINGFOLDERTYPE; }
		}

		public static string Property_IDProjectContent
		{
			get { return MEMBER_IDPROJECTCONTENT; }
		}

		public static string Property_ProjectContentState
		{
			get { return MEMBER_PROJECTCONTENTSTATE; }
		}

		public static string Property_IDProjectDescSharedString
		{
			get { return MEMBER_IDPROJECTDESCSHAREDSTRING; }
		}

		public static string Property_ReportingFolderTypeID
		{
			get { return MEMBER_REPORTINGFOLDERTYPEID; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Each call returns a new collection listing all eighteen columns in constant order.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGPARENTFOLDER, MEMBER_NAME, MEMBER_IDPROJECTLANGUAGE, MEMBER_DESCRIPTION, MEMBER_IDPROJECTNAMESHAREDSTRING, MEMBER_IDREPORTING, MEMBER_CHILDORDER, MEMBER_IDREPORTINGPOVAREABACKGROUND, MEMBER_ISADHOC, MEMBER_ISLISTDEPENDENT, MEMBER_ISPRIVATE, MEMBER_ISTEMPLATE, MEMBER_IDREPORTINGFOLDERTYPE, MEMBER_IDPROJECTCONTENT, MEMBER_PROJECTCONTENTSTATE, MEMBER_IDPROJECTDESCSHAREDSTRING, MEMBER_REPORTINGFOLDERTYPEID};
		}

		protected internal ReportingFolder(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The display name is the Name column after OnAccess, which may be null when the row
			// held DBNull or after Clear().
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
			// The base state is reset first, then every member except m_ID goes to its default.
			// Strings become null rather than the initial "" for m_Name, Guids become Guid.Empty,
			// flags become false, and the numbers become 0.
			base.Clear();
			m_IDReportingParentFolder = default(Guid);
			m_Name = default(string);
			m_IDProjectLanguage = default(Guid);
			m_Description = default(string);
			m_IDProjectNameSharedString = default(Guid);
			m_IDReporting = default(Guid);
			m_ChildOrder = default(double);
			m_IDReportingPOVAreaBackground = default(Guid);
			m_IsAdhoc = default(bool);
			m_IsListDependent = default(bool);
			m_IsPrivate = default(bool);
			m_IsTemplate = default(bool);
			m_IDReportingFolderType = default(Guid);
			m_IDProjectContent = default(Guid);
			m_ProjectContentState = default(int);
			m_IDProjectDescSharedString = default(Guid);
			m_ReportingFolderTypeID = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Every column is read by name, so a row missing any of the eighteen throws from the
			// DataRow indexer part-way through, leaving later fields as they were.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingParentFolder = DWConvertion.ToGuid(dr["IDReportingParentFolder"]);
			// A DBNull text becomes null; other values go through ToString(), and the same rule
			// applies to Description below.
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_IDProjectLanguage = DWConvertion.ToGuid(dr["IDProjectLanguage"]);
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDProjectNameSharedString = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			this.m_IDReporting = DWConvertion.ToGuid(dr["IDReporting"]);
			this.m_ChildOrder = dr["ChildOrder"] is DBNull ? 0.0 : Convert.ToDouble(dr["ChildOrder"]);
			this.m_IDReportingPOVAreaBackground = DWConvertion.ToGuid(dr["IDReportingPOVAreaBackground"]);
			// Each of the four flags maps DBNull to false and converts other values with
			// DWConvertion.ToBoolean.
			this.m_IsAdhoc = dr["IsAdhoc"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsAdhoc"]);
			this.m_IsListDependent = dr["IsListDependent"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsListDependent"]);
			this.m_IsPrivate = dr["IsPrivate"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsPrivate"]);
			this.m_IsTemplate = dr["IsTemplate"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsTemplate"]);
			this.m_IDReportingFolderType = DWConvertion.ToGuid(dr["IDReportingFolderType"]);
			this.m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);
			// DBNull maps to 0; other values go through Convert.ToInt32, which throws on overflow
			// or an unconvertible value.
			this.m_ProjectContentState = dr["ProjectContentState"] is DBNull ? 0 : Convert.ToInt32(dr["ProjectContentState"]);
			this.m_IDProjectDescSharedString = DWConvertion.ToGuid(dr["IDProjectDescSharedString"]);
			this.m_ReportingFolderTypeID = DWConvertion.ToGuid(dr["ReportingFolderTypeID"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes to its column's position in dt, so arr must match dt.Columns in
			// length; a column missing from dt gives -1 and throws IndexOutOfRangeException. Null
			// strings are written as null.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPARENTFOLDER)] = m_IDReportingParentFolder;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTLANGUAGE)] = m_IDProjectLanguage;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTNAMESHAREDSTRING)] = m_IDProjectNameSharedString;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTING)] = m_IDReporting;
			arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = m_ChildOrder;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPOVAREABACKGROUND)] = m_IDReportingPOVAreaBackground;
			arr[dt.Columns.IndexOf(MEMBER_ISADHOC)] = m_IsAdhoc;
			arr[dt.Columns.IndexOf(MEMBER_ISLISTDEPENDENT)] = m_IsListDependent;
			arr[dt.Columns.IndexOf(MEMBER_ISPRIVATE)] = m_IsPrivate;
			arr[dt.Columns.IndexOf(MEMBER_ISTEMPLATE)] = m_IsTemplate;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGFOLDERTYPE)] = m_IDReportingFolderType;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCONTENT)] = m_IDProjectContent;
			arr[dt.Columns.IndexOf(MEMBER_PROJECTCONTENTSTATE)] = m_ProjectContentState;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTDESCSHAREDSTRING)] = m_IDProjectDescSharedString;
			arr[dt.Columns.IndexOf(MEMBER_REPORTINGFOLDERTYPEID)] = m_ReportingFolderTypeID;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new is written, and false comes back only
			// when Update(throwException) returns false. None of the child collections below are
			// saved from here.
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
				// Unlike every other getter in this class, ID skips OnAccess.
				return m_ID;
			}
		}

		public ReportingFolders Parent
		{
			get
			{
				OnAccess();
				// This is a direct cast of m_Parent, which throws InvalidCastException if the
				// parent is not a ReportingFolders.
				return (ReportingFolders)(m_Parent);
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
				// OnAccess runs before the write only when the root allows setters to refresh.
				// When CanChange(true) is false the value is discarded without an error, and every
				// plain setter below follows this rule.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// This stores the parent key as given, with no check that it names an existing
					// folder or differs from this folder's own ID.
					this.m_IDReportingParentFolder = value;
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

		public Guid IDProjectLanguage
		{
			get
			{
				OnAccess();
				return m_IDProjectLanguage;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// This raw Guid setter skips the same-root check made by the ProjectLanguage
					// setter.
					this.m_IDProjectLanguage = value;
					SetChanged();
				}
			}
		}

		public ProjectLanguage ProjectLanguage
		{
			get
			{
				// Guid.Empty returns null. A cached ProjectLanguage is returned as is; otherwise,
				// also when the cache holds a different type under this Guid, a new parentless
				// ProjectLanguages with the same read-only flag is initialised with WC_PREFIX plus
				// ID='<upper-case Guid>' and indexed by the Guid.
				if (m_IDProjectLanguage != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectLanguage);
					if (ic is ProjectLanguage)
					{
						return (ProjectLanguage)ic;
					}
					ProjectLanguages parent = this.Root().Factory.CreateProjectLanguages(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectLanguage.ToString().ToUpper() + @"'");
					return parent[m_IDProjectLanguage];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null clears the key to Guid.Empty. A value from a different root
				// throws InconsistentMemberPropertyException with both roots' CosID before the key
				// changes; otherwise the value's Identification() is stored and SetChanged runs.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectLanguage = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectLanguage = value.Identification();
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
					// null is accepted here and written to the Description column as null.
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

		public ProjectSharedString ProjectNameSharedString
		{
			get
			{
				// This resolves m_IDProjectNameSharedString to a ProjectSharedString. The same
				// type is reached through m_IDProjectDescSharedString below, so the two keys may
				// point to different objects or the same one.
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
				// Assigning null gives Guid.Empty, and a shared string from another root throws
				// without changing the key.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectNameSharedString = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectNameSharedString = value.Identification();
					}
					SetChanged();
				}
			}
		}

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
				// This uses the same cache-then-collection lookup, keyed on m_IDReporting through
				// a new Reportings collection; Guid.Empty returns null.
				if (m_IDReporting != System.Guid.Empty)
				{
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
				// Assigning null clears the key, and a Reporting from a different root throws
				// InconsistentMemberPropertyException.
				if (CanChange(true))
				{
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
					// Any double is stored, including negative or fractional values; no bound is
					// checked here.
					this.m_ChildOrder = value;
					SetChanged();
				}
			}
		}

		public Guid IDReportingPOVAreaBackground
		{
			get
			{
				OnAccess();
				return m_IDReportingPOVAreaBackground;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingPOVAreaBackground = value;
					SetChanged();
				}
			}
		}

		public ReportingPOVAreaBackground ReportingPOVAreaBackground
		{
			get
			{
				// This resolves m_IDReportingPOVAreaBackground, loading a new
				// ReportingPOVAreaBackgrounds collection when the cache has no object of that type
				// under the Guid.
				if (m_IDReportingPOVAreaBackground != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingPOVAreaBackground);
					if (ic is ReportingPOVAreaBackground)
					{
						return (ReportingPOVAreaBackground)ic;
					}
					ReportingPOVAreaBackgrounds parent = this.Root().Factory.CreateReportingPOVAreaBackgrounds(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingPOVAreaBackground.ToString().ToUpper() + @"'");
					return parent[m_IDReportingPOVAreaBackground];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null clears the key, and an object from another root throws before
				// anything is stored.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDReportingPOVAreaBackground = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingPOVAreaBackground = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public bool IsAdhoc
		{
			get
			{
				OnAccess();
				return m_IsAdhoc;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsAdhoc = value;
					SetChanged();
				}
			}
		}

		public bool IsListDependent
		{
			get
			{
				OnAccess();
				return m_IsListDependent;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsListDependent = value;
					SetChanged();
				}
			}
		}

		public bool IsPrivate
		{
			get
			{
				OnAccess();
				return m_IsPrivate;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsPrivate = value;
					SetChanged();
				}
			}
		}

		public bool IsTemplate
		{
			get
			{
				OnAccess();
				return m_IsTemplate;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsTemplate = value;
					SetChanged();
				}
			}
		}

		public Guid IDReportingFolderType
		{
			get
			{
				OnAccess();
				return m_IDReportingFolderType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingFolderType = value;
					SetChanged();
				}
			}
		}

		public ReportingFolderType ReportingFolderType
		{
			get
			{
				// This is keyed on m_IDReportingFolderType only; ReportingFolderTypeID plays no
				// part in this lookup.
				if (m_IDReportingFolderType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingFolderType);
					if (ic is ReportingFolderType)
					{
						return (ReportingFolderType)ic;
					}
					ReportingFolderTypes parent = this.Root().Factory.CreateReportingFolderTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingFolderType.ToString().ToUpper() + @"'");
					return parent[m_IDReportingFolderType];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null gives Guid.Empty, a value from a different root throws, and
				// otherwise the value's identity goes into m_IDReportingFolderType, leaving
				// ReportingFolderTypeID unchanged.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDReportingFolderType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingFolderType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDProjectContent
		{
			get
			{
				OnAccess();
				return m_IDProjectContent;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectContent = value;
					SetChanged();
				}
			}
		}

		public ProjectContent ProjectContent
		{
			get
			{
				// This uses the same lookup, keyed on m_IDProjectContent through a new
				// ProjectContents collection when no cached ProjectContent exists.
				if (m_IDProjectContent != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectContent);
					if (ic is ProjectContent)
					{
						return (ProjectContent)ic;
					}
					ProjectContents parent = this.Root().Factory.CreateProjectContents(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectContent.ToString().ToUpper() + @"'");
					return parent[m_IDProjectContent];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null clears the key, and a ProjectContent from another root throws
				// InconsistentMemberPropertyException.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDProjectContent = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectContent = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public int ProjectContentState
		{
			get
			{
				OnAccess();
				return m_ProjectContentState;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// Any int is stored; no range check is made here.
					this.m_ProjectContentState = value;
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

		public ProjectSharedString ProjectDescSharedString
		{
			get
			{
				// This uses the same lookup as ProjectNameSharedString but reads the description
				// key.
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
				// Assigning null clears the description key, and a shared string from a different
				// root throws.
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

		public Guid ReportingFolderTypeID
		{
			get
			{
				OnAccess();
				return m_ReportingFolderTypeID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// This stored Guid has no navigation property and is independent of
					// IDReportingFolderType.
					this.m_ReportingFolderTypeID = value;
					SetChanged();
				}
			}
		}

		public ReportingFolderPrints ReportingFolderPrints
		{
			get
			{
				ReportingFolderPrints collection = null;
				// A folder with Guid.Empty as identity gets null rather than a collection; each
				// read builds a new one.
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingFolderPrints(this, this.IsReadOnly);
					// The print rows are filtered on their IDReportingFolder column against this
					// folder's upper-case Guid, and the second argument is false while this folder
					// is still new.
					collection.Init(WC_PREFIX + @"IDReportingFolder='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingFolderRolePermissions ReportingFolderRolePermissions
		{
			get
			{
				ReportingFolderRolePermissions collection = null;
				// This builds a new collection on each read, or null when the identity is empty,
				// filtered on IDReportingFolder with !IsNew passed on.
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingFolderRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingFolder='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingReports ReportingReports
		{
			get
			{
				ReportingReports collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReports(this, this.IsReadOnly);
					// The reports are filtered on IDReportingParentFolder, not IDReportingFolder
					// as in the other child collections.
					collection.Init(WC_PREFIX + @"IDReportingParentFolder='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingPOVs ReportingPOVs
		{
			get
			{
				ReportingPOVs collection = null;
				// This returns null for an empty identity; otherwise it builds a new collection
				// filtered on IDReportingFolder, passing false while this folder is new.
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingPOVs(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDReportingFolder='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
