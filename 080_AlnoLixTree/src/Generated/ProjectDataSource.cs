// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectDataSource</c> represents a ProjectDataSource.
	/// </summary>
	public partial class ProjectDataSource : DataObjectBase
	{
		/// <summary>
		/// Type-name constants: ObjectType() returns OBJECT_TYPE, and the static ObjectName()
		/// returns CLASSNAME, so the name is available without an instance.
		/// </summary>
		internal const string CLASSNAME = "ProjectDataSource";
		internal const string OBJECT_TYPE = "ProjectDataSource";
		/// <summary>
		/// Returned by IsSsoMember(); as a const false, that override answers false for every
		/// instance of this class.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names of the backing table, used by DataMembers() and UpdateMember().
		/// RefreshMember() spells the same names as string literals, so renaming a column means
		/// changing both the constant and the literal there.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_IDDATABASEPROVIDER = "IDDatabaseProvider";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_CONNECTIONSTRING = "ConnectionString";
		internal const string MEMBER_DATABASEPATH = "DatabasePath";
		internal const string MEMBER_CLUSTERINGSLAG = "ClusteringSlag";
		internal const string MEMBER_USELANGUAGEOFUSER = "UseLanguageOfUser";
		internal const string MEMBER_WEBLOCALTRANS = "WebLocalTrans";
		internal const string MEMBER_WINLOCALTRANS = "WinLocalTrans";
		internal const string MEMBER_XML = "XML";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";
		internal const string MEMBER_IDDATABASEAUTHENTICATIONTYPE = "IDDatabaseAuthenticationType";
		internal const string MEMBER_IDDATABASEPROVIDERTYPE = "IDDatabaseProviderType";
		internal const string MEMBER_IDPROJECTCONTENT = "IDProjectContent";
		internal const string MEMBER_PROJECTCONTENTSTATE = "ProjectContentState";
		/// <summary>
		/// This column is kept apart from IDDatabaseProvider. It is read, set and saved on its own,
		/// and no navigation property in this class resolves it to an object.
		/// </summary>
		internal const string MEMBER_DATABASEPROVIDERID = "DatabaseProviderID";

		/// <summary>
		/// Fields are declared in the same order as DataMembers(). m_ID is the key returned by
		/// Identification(), and only the internal Identification(Guid) overload and
		/// RefreshMember() write it.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDProject;
		private Guid m_IDDatabaseProvider;
		/// <summary>
		/// This field starts as the empty string. Clear() and a DBNull Name column both set it to
		/// null, so Name and IdentificationName() can return either value.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_ConnectionString;
		private string m_DatabasePath;
		private int m_ClusteringSlag;
		private bool m_UseLanguageOfUser;
		private int m_WebLocalTrans;
		private int m_WinLocalTrans;
		private string m_XML;
		private Guid m_IDXMLDefinition;
		private Guid m_IDDatabaseAuthenticationType;
		private Guid m_IDDatabaseProviderType;
		private Guid m_IDProjectContent;
		private int m_ProjectContentState;
		private Guid m_DatabaseProviderID;

		/// <summary>
		/// Public read-only access to the internal column-name constants, so code outside the
		/// assembly can name a column without reaching the MEMBER_ constants.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		public static string Property_IDDatabaseProvider
		{
			get { return MEMBER_IDDATABASEPROVIDER; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_ConnectionString
		{
			get { return MEMBER_CONNECTIONSTRING; }
		}

		public static string Property_DatabasePath
		{
			get { return MEMBER_DATABASEPATH; }
		}

		public static string Property_ClusteringSlag
		{
			get { return MEMBER_CLUSTERINGSLAG; }
		}

		public static string Property_UseLanguageOfUser
		{
			get { return MEMBER_USELANGUAGEOFUSER; }
		}

		public static string Property_WebLocalTrans
		{
			get { return MEMBER_WEBLOCALTRANS; }
		}

		public static string Property_WinLocalTrans
		{
			get { return MEMBER_WINLOCALTRANS; }
		}

		public static string Property_XML
		{
			get { return MEMBER_XML; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		public static string Property_IDDatabaseAuthenticationType
		{
			get { return MEMBER_IDDATABASEAUTHENTICATIONTYPE; }
		}

		public static string Property_IDDatabaseProviderType
		{
			get { return MEMBER_IDDATABASEPROVIDERTYPE; }
		}

		public static string Property_IDProjectContent
		{
			get { return MEMBER_IDPROJECTCONTENT; }
		}

		public static string Property_ProjectContentState
		{
			get { return MEMBER_PROJECTCONTENTSTATE; }
		}

		public static string Property_DatabaseProviderID
		{
			get { return MEMBER_DATABASEPROVIDERID; }
		}

		/// <summary>
		/// Builds a new collection on every call, holding all 18 column names in field order. Each
		/// caller gets its own copy, and changing it does not affect later calls.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_IDDATABASEPROVIDER, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_CONNECTIONSTRING, MEMBER_DATABASEPATH, MEMBER_CLUSTERINGSLAG, MEMBER_USELANGUAGEOFUSER, MEMBER_WEBLOCALTRANS, MEMBER_WINLOCALTRANS, MEMBER_XML, MEMBER_IDXMLDEFINITION, MEMBER_IDDATABASEAUTHENTICATIONTYPE, MEMBER_IDDATABASEPROVIDERTYPE, MEMBER_IDPROJECTCONTENT, MEMBER_PROJECTCONTENTSTATE, MEMBER_DATABASEPROVIDERID};
		}

		/// <summary>
		/// Only the base constructor runs here. Every field keeps its default, and m_Name keeps "",
		/// until RefreshMember() or a setter fills it.
		/// </summary>
		protected internal ProjectDataSource(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Returns m_ID without calling OnAccess(), unlike the data-property getters.
		/// </summary>
		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Writes the key directly and skips both CanChange() and SetChanged(). Because the
		/// overload is internal, only code in the assembly can reassign the identity this way.
		/// </summary>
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

		/// <summary>
		/// Calls OnAccess() first and then returns m_Name, which may be null or "" as described at
		/// m_Name.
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

		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Calls base.Clear() first, then sets every data field except m_ID to its type default:
		/// Guids become Guid.Empty, strings null, ints 0 and the bool false. m_ID is not touched
		/// here, so Identification() still returns the earlier key afterwards.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProject = default(Guid);
			m_IDDatabaseProvider = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_ConnectionString = default(string);
			m_DatabasePath = default(string);
			m_ClusteringSlag = default(int);
			m_UseLanguageOfUser = default(bool);
			m_WebLocalTrans = default(int);
			m_WinLocalTrans = default(int);
			m_XML = default(string);
			m_IDXMLDefinition = default(Guid);
			m_IDDatabaseAuthenticationType = default(Guid);
			m_IDDatabaseProviderType = default(Guid);
			m_IDProjectContent = default(Guid);
			m_ProjectContentState = default(int);
			m_DatabaseProviderID = default(Guid);
		}

		/// <summary>
		/// Copies one DataRow into the fields by column name. A DBNull text column becomes null, an
		/// int column 0 and the bool column false, so a stored 0 and a missing value look the same
		/// afterwards. Guid columns are passed to DWConvertion.ToGuid with no DBNull check here. If
		/// a column is missing from the row's table, the DataRow indexer throws ArgumentException,
		/// and the fields assigned before it stay overwritten.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			this.m_IDDatabaseProvider = DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_ConnectionString = dr["ConnectionString"] is DBNull ? null : dr["ConnectionString"].ToString();
			this.m_DatabasePath = dr["DatabasePath"] is DBNull ? null : dr["DatabasePath"].ToString();
			// Convert.ToInt32 accepts any convertible value, so a decimal 3.0 becomes 3. A value
			// outside the Int32 range throws OverflowException.
			this.m_ClusteringSlag = dr["ClusteringSlag"] is DBNull ? 0 : Convert.ToInt32(dr["ClusteringSlag"]);
			this.m_UseLanguageOfUser = dr["UseLanguageOfUser"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseLanguageOfUser"]);
			this.m_WebLocalTrans = dr["WebLocalTrans"] is DBNull ? 0 : Convert.ToInt32(dr["WebLocalTrans"]);
			this.m_WinLocalTrans = dr["WinLocalTrans"] is DBNull ? 0 : Convert.ToInt32(dr["WinLocalTrans"]);
			this.m_XML = dr["XML"] is DBNull ? null : dr["XML"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			this.m_IDDatabaseAuthenticationType = DWConvertion.ToGuid(dr["IDDatabaseAuthenticationType"]);
			this.m_IDDatabaseProviderType = DWConvertion.ToGuid(dr["IDDatabaseProviderType"]);
			this.m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);
			this.m_ProjectContentState = dr["ProjectContentState"] is DBNull ? 0 : Convert.ToInt32(dr["ProjectContentState"]);
			this.m_DatabaseProviderID = DWConvertion.ToGuid(dr["DatabaseProviderID"]);
		}

		/// <summary>
		/// Puts each field into arr at the index that dt.Columns.IndexOf reports for its column
		/// name. arr must therefore cover all of dt's columns, but the order of those columns does
		/// not matter. A column missing from dt gives an index of -1, and that assignment throws
		/// IndexOutOfRangeException. Null strings are stored as null, not as DBNull.Value.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_IDDATABASEPROVIDER)] = m_IDDatabaseProvider;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_CONNECTIONSTRING)] = m_ConnectionString;
			arr[dt.Columns.IndexOf(MEMBER_DATABASEPATH)] = m_DatabasePath;
			arr[dt.Columns.IndexOf(MEMBER_CLUSTERINGSLAG)] = m_ClusteringSlag;
			arr[dt.Columns.IndexOf(MEMBER_USELANGUAGEOFUSER)] = m_UseLanguageOfUser;
			arr[dt.Columns.IndexOf(MEMBER_WEBLOCALTRANS)] = m_WebLocalTrans;
			arr[dt.Columns.IndexOf(MEMBER_WINLOCALTRANS)] = m_WinLocalTrans;
			arr[dt.Columns.IndexOf(MEMBER_XML)] = m_XML;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
			arr[dt.Columns.IndexOf(MEMBER_IDDATABASEAUTHENTICATIONTYPE)] = m_IDDatabaseAuthenticationType;
			arr[dt.Columns.IndexOf(MEMBER_IDDATABASEPROVIDERTYPE)] = m_IDDatabaseProviderType;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCONTENT)] = m_IDProjectContent;
			arr[dt.Columns.IndexOf(MEMBER_PROJECTCONTENTSTATE)] = m_ProjectContentState;
			arr[dt.Columns.IndexOf(MEMBER_DATABASEPROVIDERID)] = m_DatabaseProviderID;
		}

		/// <summary>
		/// Saves only this object. Update(throwException) runs when IsValid holds and the object is
		/// checked out or new, and a false result from it is returned. Every other path returns
		/// true, including an invalid object that was not written. The recursive flag is not read
		/// here.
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
		/// Returns m_ID directly, with no OnAccess() call and no setter. The key changes only
		/// through Identification(Guid) or RefreshMember().
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Casts the owning collection held in m_Parent. A null m_Parent gives null, and a parent
		/// of another type makes the cast throw InvalidCastException.
		/// </summary>
		public ProjectDataSources Parent
		{
			get
			{
				OnAccess();
				return (ProjectDataSources)(m_Parent);
			}
		}

		/// <summary>
		/// Raw key of the related Project; the Project property below resolves it to an object.
		/// </summary>
		public Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			// All writable properties here share this setter pattern. OnAccess() runs only when
			// Root().AllowSetterToRefreshMember is true. The value is stored and SetChanged()
			// called only if CanChange(true) returns true. When CanChange(true) returns false, the
			// value is dropped without an exception, so the caller gets no sign that nothing
			// changed.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProject = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves IDProject to an object, and Guid.Empty returns null without any lookup.
		/// Otherwise Root().Cache is asked first, and its result is used only if it is a Project.
		/// On a miss, a Projects collection is created with no parent and this object's read-only
		/// flag, then given a filter of WC_PREFIX plus ID='&lt;upper-case key&gt;' and indexed by
		/// the key. For key a1b2c3d4-0000-4e5f-9abc-def012345678, the text after WC_PREFIX is
		/// ID='A1B2C3D4-0000-4E5F-9ABC-DEF012345678'. This getter never calls OnAccess().
		/// </summary>
		public Project Project
		{
			get
			{
				if (m_IDProject != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProject);
					if (ic is Project)
					{
						return (Project)ic;
					}
					Projects parent = this.Root().Factory.CreateProjects(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProject.ToString().ToUpper() + @"'");
					return parent[m_IDProject];
				}
				return null;
			}
			// Setting null clears the link to Guid.Empty. A Project from a different Root() throws
			// InconsistentMemberPropertyException, carrying ObjectType() and both roots' CosID,
			// before any field changes. Otherwise only the project's Identification() is kept, not
			// the object itself.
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
						this.m_IDProject = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProject = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Raw key that the DatabaseProvider property resolves; it is a different column from
		/// DatabaseProviderID.
		/// </summary>
		public Guid IDDatabaseProvider
		{
			get
			{
				OnAccess();
				return m_IDDatabaseProvider;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDatabaseProvider = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Uses the same empty check and cache-then-query lookup as Project, over
		/// DatabaseProviders. A cached object of another type falls through to the query.
		/// </summary>
		public DatabaseProvider DatabaseProvider
		{
			get
			{
				if (m_IDDatabaseProvider != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDDatabaseProvider);
					if (ic is DatabaseProvider)
					{
						return (DatabaseProvider)ic;
					}
					DatabaseProviders parent = this.Root().Factory.CreateDatabaseProviders(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDDatabaseProvider.ToString().ToUpper() + @"'");
					return parent[m_IDDatabaseProvider];
				}
				return null;
			}
			// Follows the same rules as the Project setter: null stores Guid.Empty, an object from
			// another Root() throws, and only the key is kept.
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
						this.m_IDDatabaseProvider = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDDatabaseProvider = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// This is the value IdentificationName() returns, after the same OnAccess() call.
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

		/// <summary>
		/// Stored and saved as plain text in the ConnectionString column; nothing in this class
		/// parses or checks it.
		/// </summary>
		public string ConnectionString
		{
			get
			{
				OnAccess();
				return m_ConnectionString;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ConnectionString = value;
					SetChanged();
				}
			}
		}

		public string DatabasePath
		{
			get
			{
				OnAccess();
				return m_DatabasePath;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DatabasePath = value;
					SetChanged();
				}
			}
		}

		public int ClusteringSlag
		{
			get
			{
				OnAccess();
				return m_ClusteringSlag;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ClusteringSlag = value;
					SetChanged();
				}
			}
		}

		public bool UseLanguageOfUser
		{
			get
			{
				OnAccess();
				return m_UseLanguageOfUser;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseLanguageOfUser = value;
					SetChanged();
				}
			}
		}

		public int WebLocalTrans
		{
			get
			{
				OnAccess();
				return m_WebLocalTrans;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_WebLocalTrans = value;
					SetChanged();
				}
			}
		}

		public int WinLocalTrans
		{
			get
			{
				OnAccess();
				return m_WinLocalTrans;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_WinLocalTrans = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Held only as a string; nothing in this class parses it or checks it against
		/// IDXMLDefinition.
		/// </summary>
		public string XML
		{
			get
			{
				OnAccess();
				return m_XML;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XML = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLDefinition = value;
					SetChanged();
				}
			}
		}

		public Guid IDDatabaseAuthenticationType
		{
			get
			{
				OnAccess();
				return m_IDDatabaseAuthenticationType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDatabaseAuthenticationType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved through DatabaseAuthenticationTypes, using the same cache-then-query lookup and
		/// same-root setter rule as Project.
		/// </summary>
		public DatabaseAuthenticationType DatabaseAuthenticationType
		{
			get
			{
				if (m_IDDatabaseAuthenticationType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDDatabaseAuthenticationType);
					if (ic is DatabaseAuthenticationType)
					{
						return (DatabaseAuthenticationType)ic;
					}
					DatabaseAuthenticationTypes parent = this.Root().Factory.CreateDatabaseAuthenticationTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDDatabaseAuthenticationType.ToString().ToUpper() + @"'");
					return parent[m_IDDatabaseAuthenticationType];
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
						this.m_IDDatabaseAuthenticationType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDDatabaseAuthenticationType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDDatabaseProviderType
		{
			get
			{
				OnAccess();
				return m_IDDatabaseProviderType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDatabaseProviderType = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolved through DatabaseProviderTypes, using the same lookup and setter rule as
		/// Project.
		/// </summary>
		public DatabaseProviderType DatabaseProviderType
		{
			get
			{
				if (m_IDDatabaseProviderType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDDatabaseProviderType);
					if (ic is DatabaseProviderType)
					{
						return (DatabaseProviderType)ic;
					}
					DatabaseProviderTypes parent = this.Root().Factory.CreateDatabaseProviderTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDDatabaseProviderType.ToString().ToUpper() + @"'");
					return parent[m_IDDatabaseProviderType];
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
						this.m_IDDatabaseProviderType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDDatabaseProviderType = value.Identification();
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

		/// <summary>
		/// Resolved through ProjectContents, using the same lookup and setter rule as Project.
		/// </summary>
		public ProjectContent ProjectContent
		{
			get
			{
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

		/// <summary>
		/// A plain int stored next to IDProjectContent. A DBNull column loads as 0, and the setter
		/// checks no range.
		/// </summary>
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
					this.m_ProjectContentState = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Set and saved independently of IDDatabaseProvider, so nothing here keeps the two keys
		/// equal.
		/// </summary>
		public Guid DatabaseProviderID
		{
			get
			{
				OnAccess();
				return m_DatabaseProviderID;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DatabaseProviderID = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while Identification() is Guid.Empty. Otherwise the factory is called on
		/// every read with this object as parent. The result is given a filter on
		/// IDProjectDataSource equal to the upper-cased key, plus a second Init argument of !IsNew,
		/// which is false for a new object. Two reads therefore give two separately created and
		/// initialised collections.
		/// </summary>
		public ProjectAliass ProjectAliass
		{
			get
			{
				ProjectAliass collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectAliass(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProjectDataSource='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Built the same way as ProjectAliass, over the settings whose IDProjectDataSource equals
		/// this object's key.
		/// </summary>
		public ProjectDataSourceSettings ProjectDataSourceSettings
		{
			get
			{
				ProjectDataSourceSettings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectDataSourceSettings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProjectDataSource='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
