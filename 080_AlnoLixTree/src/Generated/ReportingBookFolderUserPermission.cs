// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingBookFolderUserPermission</c> represents a ReportingBookFolderUserPermission.
	/// </summary>
	public partial class ReportingBookFolderUserPermission : DataObjectBase
	{
		internal const string CLASSNAME = "ReportingBookFolderUserPermission";
		internal const string OBJECT_TYPE = "ReportingBookFolderUserPermission";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGBOOKFOLDER = "IDReportingBookFolder";

		private Guid m_ID;
		private Guid m_IDReportingBookFolder;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingBookFolder
		{
			get { return MEMBER_IDREPORTINGBOOKFOLDER; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGBOOKFOLDER};
		}

		protected internal ReportingBookFolderUserPermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		/// <summary>
		/// Returns the Guid text, with OnAccess first; the ID getter and Identification skip
		/// OnAccess.
		/// </summary>
		public override string IdentificationName()
		{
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

		/// <summary>
		/// Resets only IDReportingBookFolder; m_ID survives, so the object keeps its identity after
		/// clearing.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReportingBookFolder = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingBookFolder = DWConvertion.ToGuid(dr["IDReportingBookFolder"]);
		}

		/// <summary>
		/// Both columns must exist in the table; IndexOf gives -1 for a missing one and the
		/// assignment then throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGBOOKFOLDER)] = m_IDReportingBookFolder;
		}

		/// <summary>
		/// Saves only a valid object that is checked out or new; false comes back only from a
		/// failed Update, and an object needing no save reports true.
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

		public ReportingBookFolderUserPermissions Parent
		{
			get
			{
				OnAccess();
				return (ReportingBookFolderUserPermissions)(m_Parent);
			}
		}

		public ReportingBookFolderUserPermissionHistories History
		{
			get
			{
				// The factory is asked for a history collection of this object on every read; the
				// result is not kept.
				return this.Root().Factory.CreateReportingBookFolderUserPermissionHistories(this.Root(), this);
			}
		}

		public Guid IDReportingBookFolder
		{
			get
			{
				OnAccess();
				return m_IDReportingBookFolder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// The field changes and SetChanged is called only when CanChange(true) succeeds;
				// OnAccess runs before it only if the root allows setters to refresh members.
				if ((CanChange(true)))
				{
					this.m_IDReportingBookFolder = value;
					SetChanged();
				}
			}
		}

		public ReportingBookFolder ReportingBookFolder
		{
			get
			{
				// Guid.Empty gives null. A cached object of type ReportingBookFolder is returned
				// directly. Otherwise a folder collection with a null parent is built, filtered on
				// ID equal to the upper-case Guid text, and indexed by the Guid. Unlike the Guid
				// property, this getter does not call OnAccess.
				if (m_IDReportingBookFolder != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingBookFolder);
					if (ic is ReportingBookFolder)
					{
						return (ReportingBookFolder)ic;
					}
					ReportingBookFolders parent = this.Root().Factory.CreateReportingBookFolders(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingBookFolder.ToString().ToUpper() + @"'");
					return parent[m_IDReportingBookFolder];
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
					// Null stores Guid.Empty. A folder from another root throws
					// InconsistentMemberPropertyException with both root CosIDs, before any field
					// changes. Otherwise only the folder's Identification is stored, not the
					// object itself.
					if (value == null)
					{
						this.m_IDReportingBookFolder = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingBookFolder = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
