// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>Permission</c> represents a Permission.
	/// </summary>
	public partial class Permission : DataObjectBase
	{
		internal const string CLASSNAME = "Permission";
		internal const string OBJECT_TYPE = "Permission";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These are the column names of the permission table. RefreshMember reads the same names
		/// as string literals rather than through these constants, so a renamed column must be
		/// changed in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_TYPE = "Type";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_XMLDEFINITION = "XMLDefinition";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";

		private Guid m_ID;
		private Guid m_Type;
		/// <summary>
		/// Starts as an empty string, yet Clear and a DBNull Name column both leave null, so Name
		/// and IdentificationName can return null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_XMLDefinition;
		private Guid m_IDXMLDefinition;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Type
		{
			get { return MEMBER_TYPE; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_XMLDefinition
		{
			get { return MEMBER_XMLDEFINITION; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Lists the six members in the order UpdateMember writes them and returns a fresh
			// collection on each call. A new member also needs RefreshMember, UpdateMember and
			// Clear updated.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_TYPE, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_XMLDEFINITION, MEMBER_IDXMLDEFINITION};
		}

		protected internal Permission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// m_ID is not reset here, so after Clear the object keeps its Guid and the child
			// collection getters below still build their filters from it.
			m_Type = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_XMLDefinition = default(string);
			m_IDXMLDefinition = default(Guid);
		}

		/// <summary>
		/// Type and IDXMLDefinition are Guids read through DWConvertion.ToGuid, while Name,
		/// Description and XMLDefinition become null on DBNull. A missing column makes the DataRow
		/// indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Type = DWConvertion.ToGuid(dr["Type"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_XMLDefinition = dr["XMLDefinition"] is DBNull ? null : dr["XMLDefinition"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Writes by column position from dt.Columns.IndexOf; a table missing any of the six
			// columns gives index -1 and an IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_TYPE)] = m_Type;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_XMLDEFINITION)] = m_XMLDefinition;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Update runs only for a valid permission that is checked out or new, and Update
			// returning false is the only way this method returns false.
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

		public Permissions Parent
		{
			get
			{
				OnAccess();
				// Throws InvalidCastException if the object was built under a collection that is
				// not Permissions; a null parent passes through as null.
				return (Permissions)(m_Parent);
			}
		}

		public PermissionHistories History
		{
			get
			{
				// Calls the root's factory on every read, passing the root and this permission.
				return this.Root().Factory.CreatePermissionHistories(this.Root(), this);
			}
		}

		public Guid Type
		{
			get
			{
				OnAccess();
				return m_Type;
			}
			set
			{
				// As in every setter here, OnAccess runs first only when the root's
				// AllowSetterToRefreshMember is set, and a false CanChange(true) discards the
				// value without SetChanged.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Type = value;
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

		public string XMLDefinition
		{
			get
			{
				OnAccess();
				return m_XMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLDefinition = value;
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

		public AleaRolePermissions AleaRolePermissions
		{
			get
			{
				// Null is returned while Identification() is Guid.Empty, as for an object whose ID
				// has not been assigned. Otherwise the factory builds the collection with this
				// permission as parent and with its read-only flag.
				AleaRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateAleaRolePermissions(this, this.IsReadOnly);
					// The filter is WC_PREFIX followed by IDPermission='…' with the Guid's text
					// upper-cased, so 3f2504e0-4f89-11d3-9a0c-0305e82c3301 becomes
					// 3F2504E0-4F89-11D3-9A0C-0305E82C3301. The second Init argument is false only
					// while the permission is new.
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public AleaUserPermissions AleaUserPermissions
		{
			get
			{
				// This and each collection getter below repeat the same steps with their own
				// factory method and the same IDPermission filter, so a change to the filter
				// format has to be made in every one.
				AleaUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateAleaUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingStoreRolePermissions ApplicationBookingStoreRolePermissions
		{
			get
			{
				ApplicationBookingStoreRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingStoreRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingStoreUserPermissions ApplicationBookingStoreUserPermissions
		{
			get
			{
				ApplicationBookingStoreUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingStoreUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationPlanningRolePermissions ApplicationPlanningRolePermissions
		{
			get
			{
				ApplicationPlanningRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// Each read calls the factory and Init again, so a caller that walks a
					// collection several times should hold on to the reference instead of reading
					// the property again.
					collection = this.Root().Factory.CreateApplicationPlanningRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelRolePermissions ModelRolePermissions
		{
			get
			{
				ModelRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelUserPermissions ModelUserPermissions
		{
			get
			{
				ModelUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectRolePermissions ProjectRolePermissions
		{
			get
			{
				ProjectRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// ProjectUserPermissions is also reachable from Project, whose getter filters
					// on IDProjectOrModel with the project as parent; here the parent is the
					// permission and the filter column is IDPermission.
					collection = this.Root().Factory.CreateProjectRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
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
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookFolderRolePermissions ReportingBookFolderRolePermissions
		{
			get
			{
				ReportingBookFolderRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookFolderRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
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
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingBookUserPermissions ReportingBookUserPermissions
		{
			get
			{
				ReportingBookUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingBookUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingFolderUserPermissions ReportingFolderUserPermissions
		{
			get
			{
				ReportingFolderUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingFolderUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingReportRolePermissions ReportingReportRolePermissions
		{
			get
			{
				ReportingReportRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingReportUserPermissions ReportingReportUserPermissions
		{
			get
			{
				ReportingReportUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingReportUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingRolePermissions ReportingRolePermissions
		{
			get
			{
				ReportingRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ReportingUserPermissions ReportingUserPermissions
		{
			get
			{
				ReportingUserPermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateReportingUserPermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public RepositoryRolePermissions RepositoryRolePermissions
		{
			get
			{
				RepositoryRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// These getters read Identification(), which returns m_ID directly, so unlike
					// Name or Description they do not call OnAccess themselves before building the
					// filter.
					collection = this.Root().Factory.CreateRepositoryRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public VisualFrameworkRolePermissions VisualFrameworkRolePermissions
		{
			get
			{
				VisualFrameworkRolePermissions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateVisualFrameworkRolePermissions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDPermission='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				// Like every collection getter here, this returns null for a permission without an
				// ID, so callers must check for null before iterating.
				return collection;
			}
		}
		/// <summary>
		/// The name of the permission in a culture. The repository keeps one name per permission,
		/// so every culture (null for the current one) gets that name.
		/// </summary>
		public string NameByCulture(System.Globalization.CultureInfo culture)
		{
			// Reads through the Name getter rather than m_Name, so OnAccess runs first, and a
			// cleared or DBNull name comes back as null.
			return Name;
		}

		/// <summary>The description of the permission in a culture (the one stored description).</summary>
		public string DescriptionByCulture(System.Globalization.CultureInfo culture)
		{
			// Goes through the Description getter, so OnAccess runs first and a missing
			// description is returned as null.
			return Description;
		}
	}
}
