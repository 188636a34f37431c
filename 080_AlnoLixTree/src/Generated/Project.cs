// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>Project</c> represents a Project.
	/// </summary>
	public partial class Project : DataObjectBase
	{
		internal const string CLASSNAME = "Project";
		internal const string OBJECT_TYPE = "Project";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These are the column names of the project table. RefreshMember uses literal copies of
		/// them, so renaming one needs both places changed.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_UPGRADEVERSION = "UpgradeVersion";
		internal const string MEMBER_SHAREDSTRINGCULTURE = "SharedStringCulture";

		private Guid m_ID;
		/// <summary>
		/// Empty on a fresh object, but null after Clear or when the Name column holds DBNull.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private int m_UpgradeVersion;
		private string m_SharedStringCulture;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_UpgradeVersion
		{
			get { return MEMBER_UPGRADEVERSION; }
		}

		public static string Property_SharedStringCulture
		{
			get { return MEMBER_SHAREDSTRINGCULTURE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Builds a new collection of the five members on each call, in the same order
			// UpdateMember writes them.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_UPGRADEVERSION, MEMBER_SHAREDSTRINGCULTURE};
		}

		protected internal Project(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			base.Clear();
			// m_ID is left out of the reset, so the project keeps its identity and its child
			// collection getters still build their filters from it.
			m_Name = default(string);
			m_Description = default(string);
			m_UpgradeVersion = default(int);
			m_SharedStringCulture = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// DBNull gives 0. Otherwise Convert.ToInt32 converts the value, so a stored long 12
			// becomes 12, while a value beyond the Int32 range throws OverflowException.
			this.m_UpgradeVersion = dr["UpgradeVersion"] is DBNull ? 0 : Convert.ToInt32(dr["UpgradeVersion"]);
			this.m_SharedStringCulture = dr["SharedStringCulture"] is DBNull ? null : dr["SharedStringCulture"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each field goes to its column's position in dt; a table without one of these five
			// columns gives IndexOf -1 and throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_UPGRADEVERSION)] = m_UpgradeVersion;
			arr[dt.Columns.IndexOf(MEMBER_SHAREDSTRINGCULTURE)] = m_SharedStringCulture;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid project that is checked out or new is written through Update. This
			// method returns false just when that Update call does, and true in every other case.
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
				return m_ID;
			}
		}

		public Projects Parent
		{
			get
			{
				OnAccess();
				// The cast to Projects throws InvalidCastException when the object was created
				// under another collection type and returns null for a null parent.
				return (Projects)(m_Parent);
			}
		}

		public ProjectHistories History
		{
			get
			{
				// Every read goes back to the root's factory with the root and this project.
				return this.Root().Factory.CreateProjectHistories(this.Root(), this);
			}
		}

		public ProjectRoles ProjectRoles
		{
			get
			{
				// Roles are filtered on IDProjectOrModel, not on IDProject like the collections
				// further down, so this column name must match the roles table.
				ProjectRoles collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectRoles(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProjectOrModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectUserPermissions ProjectUserPermissions
		{
			get
			{
				ProjectUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectUserPermissions(this, this.IsReadOnly);
					// Uses the same IDProjectOrModel column. Permission has a
					// ProjectUserPermissions getter too, built by the same factory method but with
					// the permission as parent and an IDPermission filter.
					collection.Init(WC_PREFIX + @"IDProjectOrModel='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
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
				// OnAccess runs before the write only when the root's AllowSetterToRefreshMember
				// is set. If CanChange(true) returns false, the value is discarded, SetChanged is
				// not called and no exception is raised; all setters here do the same.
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

		public int UpgradeVersion
		{
			get
			{
				OnAccess();
				return m_UpgradeVersion;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UpgradeVersion = value;
					SetChanged();
				}
			}
		}

		public string SharedStringCulture
		{
			get
			{
				OnAccess();
				return m_SharedStringCulture;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SharedStringCulture = value;
					SetChanged();
				}
			}
		}

		public Aleas Aleas
		{
			get
			{
				// While Identification() is Guid.Empty the getter returns null, so a project
				// without an ID yields no child collections and callers must check for null.
				Aleas collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateAleas(this, this.IsReadOnly);
					// Filters on IDProject with the ID upper-cased, so
					// 3f2504e0-4f89-11d3-9a0c-0305e82c3301 becomes
					// 3F2504E0-4F89-11D3-9A0C-0305E82C3301. The second Init argument is true for
					// any project that is not new.
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationActivityLogs ApplicationActivityLogs
		{
			get
			{
				ApplicationActivityLogs collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationActivityLogs(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingModules ApplicationBookingModules
		{
			get
			{
				ApplicationBookingModules collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingModules(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingStores ApplicationBookingStores
		{
			get
			{
				ApplicationBookingStores collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingStores(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationPlannings ApplicationPlannings
		{
			get
			{
				ApplicationPlannings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationPlannings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public DatabaseProviderTypes DatabaseProviderTypes
		{
			get
			{
				DatabaseProviderTypes collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateDatabaseProviderTypes(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public Models Models
		{
			get
			{
				Models collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModels(this, this.IsReadOnly);
					// Each of these getters calls the factory and Init anew on every read, so keep
					// the returned collection when it is used more than once.
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectAliass ProjectAliass
		{
			get
			{
				ProjectAliass collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectAliass(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectCalculations ProjectCalculations
		{
			get
			{
				ProjectCalculations collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectCalculations(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectCommands ProjectCommands
		{
			get
			{
				ProjectCommands collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectCommands(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectConsolidations ProjectConsolidations
		{
			get
			{
				ProjectConsolidations collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectConsolidations(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectContents ProjectContents
		{
			get
			{
				ProjectContents collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectContents(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectDataSources ProjectDataSources
		{
			get
			{
				ProjectDataSources collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectDataSources(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectLanguages ProjectLanguages
		{
			get
			{
				ProjectLanguages collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectLanguages(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectLists ProjectLists
		{
			get
			{
				ProjectLists collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectLists(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectSharedMedias ProjectSharedMedias
		{
			get
			{
				ProjectSharedMedias collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectSharedMedias(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectSharedStrings ProjectSharedStrings
		{
			get
			{
				ProjectSharedStrings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectSharedStrings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectStringHierarchys ProjectStringHierarchys
		{
			get
			{
				ProjectStringHierarchys collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectStringHierarchys(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectTasks ProjectTasks
		{
			get
			{
				ProjectTasks collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// All collections from Aleas onward filter on IDProject and pass this project
					// as parent together with its read-only flag.
					collection = this.Root().Factory.CreateProjectTasks(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectVariables ProjectVariables
		{
			get
			{
				ProjectVariables collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectVariables(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public Reportings Reportings
		{
			get
			{
				Reportings collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportings(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public VisualFrameworks VisualFrameworks
		{
			get
			{
				VisualFrameworks collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateVisualFrameworks(this, this.IsReadOnly);
					// A new child collection would follow the same three steps as this one: check
					// Identification() for Guid.Empty, create through the factory, then Init with
					// the IDProject filter.
					collection.Init(WC_PREFIX + @"IDProject='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
		/// <summary>
		/// Whether the session's user holds a permission on this project, given to him directly or
		/// through one of the project's roles (as Alea.GetInheritedPermission).
		/// </summary>
		public bool GetInheritedPermission(Guid PermissionID)
		{
			// Both Guids are passed to Root().Data.HasModelPermission as upper-cased strings, and
			// its answer is returned unchanged. The project ID comes from Identification(), so no
			// OnAccess call happens here.
			return Root().Data.HasModelPermission(this.Identification().ToString().ToUpper(), PermissionID.ToString().ToUpper());
		}
	}
}
