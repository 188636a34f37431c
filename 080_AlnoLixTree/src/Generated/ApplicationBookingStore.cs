// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ApplicationBookingStore</c> represents a ApplicationBookingStore.
	/// </summary>
	public partial class ApplicationBookingStore : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME is returned by the static ObjectName and OBJECT_TYPE by ObjectType, which also
		/// names the type in the exception thrown by the reference setters; here both hold the same
		/// text.
		/// </summary>
		internal const string CLASSNAME = "ApplicationBookingStore";
		internal const string OBJECT_TYPE = "ApplicationBookingStore";
		/// <summary>
		/// Returned unchanged by IsSsoMember.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names shared by DataMembers, UpdateMember and the static Property_ accessors;
		/// RefreshMember reads the same columns through literal strings, so renaming a column means
		/// changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDPROJECTSHAREDSTRING = "IDProjectSharedString";

		private Guid m_ID;
		private Guid m_IDProject;
		/// <summary>
		/// Holds an empty string only until Clear or RefreshMember runs: Clear resets it to null,
		/// and RefreshMember stores null when the column is DBNull.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private Guid m_IDProjectSharedString;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProject
		{
			get { return MEMBER_IDPROJECT; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDProjectSharedString
		{
			get { return MEMBER_IDPROJECTSHAREDSTRING; }
		}

		/// <summary>
		/// Builds a new collection on each call, listing the five columns in declaration order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECT, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDPROJECTSHAREDSTRING};
		}

		protected internal ApplicationBookingStore(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		/// <summary>
		/// Reads m_ID without calling OnAccess, so the identity is available without touching the
		/// other members; the ID property behaves the same.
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

		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// Unlike Identification, this calls OnAccess before returning the name, the same step the
		/// other member getters take.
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
		/// Resets every member except m_ID after base.Clear, so the object keeps its identity while
		/// its data returns to defaults.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProject = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDProjectSharedString = default(Guid);
		}

		/// <summary>
		/// Guid columns go through DWConvertion.ToGuid and text columns map DBNull to null; the key
		/// is overwritten too, so the row decides the identity.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
		}

		/// <summary>
		/// Places each value at the index of its column looked up by name, so the column order of
		/// dt does not matter; a column absent from dt makes IndexOf return -1 and the array write
		/// throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRING)] = m_IDProjectSharedString;
		}

		/// <summary>
		/// Saves only this object, never the child collections, and does not use recursive; Update
		/// runs only for a valid object that is checked out or new, and false comes back only when
		/// that Update fails, so invalid or untouched objects report true.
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
				return m_ID;
			}
		}

		/// <summary>
		/// Casts the owning collection to ApplicationBookingStores; a null m_Parent gives null.
		/// </summary>
		public ApplicationBookingStores Parent
		{
			get
			{
				OnAccess();
				return (ApplicationBookingStores)(m_Parent);
			}
		}

		public Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			set
			{
				// Every setter in this class follows this order: OnAccess only when the root
				// allows setters to refresh members, then the write and SetChanged only when
				// CanChange(true) agrees; otherwise the assignment is dropped without notice.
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
		/// Resolves IDProject to an object: Guid.Empty gives null, and a cached Project is returned
		/// directly. A cache entry of another type falls through to a fresh Projects collection
		/// without a parent, initialised with a filter on the upper-case Guid text and indexed by
		/// the Guid, e.g. WC_PREFIX followed by ID='0A1B…' for a Guid whose text is 0a1b…. This
		/// getter reads m_IDProject without calling OnAccess.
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
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Null clears the link to Guid.Empty; an object from a different root throws
					// InconsistentMemberPropertyException carrying both roots' CosID, and
					// otherwise only its Identification is kept, not the object.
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

		public Guid IDProjectSharedString
		{
			get
			{
				OnAccess();
				return m_IDProjectSharedString;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectSharedString = value;
					SetChanged();
				}
			}
		}

		public ProjectSharedString ProjectSharedString
		{
			get
			{
				// Same lookup as Project: cache first, then a single-row ProjectSharedStrings
				// query on the upper-case Guid.
				if (m_IDProjectSharedString != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectSharedString);
					if (ic is ProjectSharedString)
					{
						return (ProjectSharedString)ic;
					}
					ProjectSharedStrings parent = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectSharedString.ToString().ToUpper() + @"'");
					return parent[m_IDProjectSharedString];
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
						this.m_IDProjectSharedString = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectSharedString = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public ApplicationActivityLogs ApplicationActivityLogs
		{
			get
			{
				// Child collections are rebuilt on every access: null while this object has no ID,
				// otherwise a collection owned by this object and filtered on
				// IDApplicationBookingStore; the second Init argument is true except for a new,
				// unsaved store.
				ApplicationActivityLogs collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationActivityLogs(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingDatas ApplicationBookingDatas
		{
			get
			{
				ApplicationBookingDatas collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingDatas(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingLocks ApplicationBookingLocks
		{
			get
			{
				ApplicationBookingLocks collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingLocks(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationBookingStoreAliass ApplicationBookingStoreAliass
		{
			get
			{
				ApplicationBookingStoreAliass collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationBookingStoreAliass(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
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
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ApplicationReports ApplicationReports
		{
			get
			{
				ApplicationReports collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateApplicationReports(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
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
					collection.Init(WC_PREFIX + @"IDApplicationBookingStore='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
