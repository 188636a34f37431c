// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingBookRolePermission</c> represents a ReportingBookRolePermission.
	/// </summary>
	public partial class ReportingBookRolePermission : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingBookRolePermission";
		/// <summary>
		/// OBJECT_TYPE is not the class name. ObjectType() returns this value and ObjectName()
		/// returns CLASSNAME. The navigation setters also pass ObjectType() to
		/// InconsistentMemberPropertyException, so the two strings cannot be swapped.
		/// </summary>
		internal const string OBJECT_TYPE = "ReportingObjectRolePermission";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These are the column names of the backing row. RefreshMember reads the same names as
		/// string literals, while UpdateMember and DataMembers use these constants, so renaming a
		/// column means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDFOLDERREPORT = "IDFolderReport";
		internal const string MEMBER_IDMODELROLE = "IDModelRole";
		internal const string MEMBER_IDPERMISSION = "IDPermission";
		internal const string MEMBER_IDREPORTINGBOOK = "IDReportingBook";

		/// <summary>
		/// m_ID is the identity that Identification() returns and Clear() leaves alone. The other
		/// four Guids are foreign keys, and Guid.Empty in any of them means no reference.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDFolderReport;
		private Guid m_IDModelRole;
		private Guid m_IDPermission;
		private Guid m_IDReportingBook;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDFolderReport
		{
			get { return MEMBER_IDFOLDERREPORT; }
		}

		public static string Property_IDModelRole
		{
			get { return MEMBER_IDMODELROLE; }
		}

		public static string Property_IDPermission
		{
			get { return MEMBER_IDPERMISSION; }
		}

		public static string Property_IDReportingBook
		{
			get { return MEMBER_IDREPORTINGBOOK; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Each call builds a new collection in the same order as the MEMBER_ constants, so a
			// caller may change the result without affecting later calls.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDFOLDERREPORT, MEMBER_IDMODELROLE, MEMBER_IDPERMISSION, MEMBER_IDREPORTINGBOOK};
		}

		protected internal ReportingBookRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The row has no name column, so the identity Guid converted to a string stands in as
			// the display name; OnAccess runs first, as it does for the other member reads.
			OnAccess();
			return m_ID.ToString();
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
			// The base state is cleared first, then the four foreign keys go back to Guid.Empty;
			// m_ID is not reset here, so a cleared object keeps reporting the same
			// Identification().
			base.Clear();
			m_IDFolderReport = default(Guid);
			m_IDModelRole = default(Guid);
			m_IDPermission = default(Guid);
			m_IDReportingBook = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Every column is read by name, so a row missing any of these five columns makes the
			// DataRow indexer throw before the remaining fields are assigned.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]);
			this.m_IDModelRole = DWConvertion.ToGuid(dr["IDModelRole"]);
			this.m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
			this.m_IDReportingBook = DWConvertion.ToGuid(dr["IDReportingBook"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes into the slot matching its column's position in dt, so arr must be
			// as long as dt.Columns; a column missing from dt gives IndexOf = -1 and the
			// assignment throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDFOLDERREPORT)] = m_IDFolderReport;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELROLE)] = m_IDModelRole;
			arr[dt.Columns.IndexOf(MEMBER_IDPERMISSION)] = m_IDPermission;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOK)] = m_IDReportingBook;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new is written. An invalid or untouched
			// object returns true without writing, and false comes back only when
			// Update(throwException) returns false; no child collections are written here.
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
				// Unlike the other getters, this one skips OnAccess and returns m_ID as it stands.
				return m_ID;
			}
		}

		public ReportingBookRolePermissions Parent
		{
			get
			{
				OnAccess();
				// This is a direct cast, so a parent held in m_Parent that is not a
				// ReportingBookRolePermissions throws InvalidCastException.
				return (ReportingBookRolePermissions)(m_Parent);
			}
		}

		public ReportingBookRolePermissionHistories History
		{
			get
			{
				// Every read asks the root's factory for a new history collection with this object
				// as its parent, so a caller that reads it repeatedly should keep the result.
				return this.Root().Factory.CreateReportingBookRolePermissionHistories(this.Root(), this);
			}
		}

		public Guid IDFolderReport
		{
			get
			{
				OnAccess();
				return m_IDFolderReport;
			}
			set
			{
				// OnAccess runs before a write only when the root allows setters to refresh
				// members. The value is stored and SetChanged called only if CanChange(true)
				// succeeds; otherwise the assignment is dropped without an error.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDFolderReport = value;
					SetChanged();
				}
			}
		}

		public Guid IDModelRole
		{
			get
			{
				OnAccess();
				return m_IDModelRole;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// This raw Guid setter stores any value, including one from another root; only the
				// ModelRole setter below checks the root.
				if ((CanChange(true)))
				{
					this.m_IDModelRole = value;
					SetChanged();
				}
			}
		}

		public ModelRole ModelRole
		{
			get
			{
				// Guid.Empty yields null. A cached object of type ModelRole is returned directly;
				// otherwise, whether the Guid is absent from the cache or holds another type, a
				// new parentless ModelRoles with the same read-only flag is initialised with a
				// filter of WC_PREFIX plus ID='<upper-case Guid>' and indexed by that Guid.
				if (m_IDModelRole != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelRole);
					if (ic is ModelRole)
					{
						return (ModelRole)ic;
					}
					ModelRoles parent = this.Root().Factory.CreateModelRoles(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelRole.ToString().ToUpper() + @"'");
					return parent[m_IDModelRole];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null clears the key to Guid.Empty. A ModelRole belonging to a
				// different root throws before the key changes; otherwise its Identification() is
				// stored, and either path ends in SetChanged.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelRole = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelRole = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDPermission
		{
			get
			{
				OnAccess();
				return m_IDPermission;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDPermission = value;
					SetChanged();
				}
			}
		}

		public Permission Permission
		{
			get
			{
				// This resolves the same way as ModelRole, keyed on m_IDPermission and loading
				// through a new Permissions collection when the cache has no Permission under that
				// Guid.
				if (m_IDPermission != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDPermission);
					if (ic is Permission)
					{
						return (Permission)ic;
					}
					Permissions parent = this.Root().Factory.CreatePermissions(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDPermission.ToString().ToUpper() + @"'");
					return parent[m_IDPermission];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null gives Guid.Empty, and a Permission from another root throws
				// InconsistentMemberPropertyException without changing m_IDPermission.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDPermission = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDPermission = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDReportingBook
		{
			get
			{
				OnAccess();
				return m_IDReportingBook;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingBook = value;
					SetChanged();
				}
			}
		}

		public ReportingBook ReportingBook
		{
			get
			{
				// This follows the same cache-then-collection lookup as the other references,
				// keyed on m_IDReportingBook; Guid.Empty returns null without touching the cache.
				if (m_IDReportingBook != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingBook);
					if (ic is ReportingBook)
					{
						return (ReportingBook)ic;
					}
					ReportingBooks parent = this.Root().Factory.CreateReportingBooks(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingBook.ToString().ToUpper() + @"'");
					return parent[m_IDReportingBook];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// Assigning null clears the book reference; a ReportingBook from a different root
				// throws before anything is stored.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDReportingBook = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingBook = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
