// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingFolderRolePermission</c> represents a ReportingFolderRolePermission.
	/// </summary>
	public partial class ReportingFolderRolePermission : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME is what ObjectName() returns, while ObjectType() returns OBJECT_TYPE, so the
		/// two names differ for this type.
		/// </summary>
		internal const string CLASSNAME = "ReportingFolderRolePermission";
		internal const string OBJECT_TYPE = "ReportingObjectRolePermission";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDREPORTINGFOLDER = "IDReportingFolder";

		private Guid m_ID;
		private Guid m_IDReportingFolder;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDReportingFolder
		{
			get { return MEMBER_IDREPORTINGFOLDER; }
		}

		/// <summary>
		/// These two column names are the same ones RefreshMember reads and UpdateMember writes, so
		/// a new persisted field needs adding in all three places.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDREPORTINGFOLDER};
		}

		protected internal ReportingFolderRolePermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Only m_IDReportingFolder is reset in this override; m_ID is left as it is here.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDReportingFolder = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDReportingFolder = DWConvertion.ToGuid(dr["IDReportingFolder"]);
		}

		/// <summary>
		/// IndexOf gives -1 for a column the table lacks, and writing arr[-1] then throws
		/// IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGFOLDER)] = m_IDReportingFolder;
		}

		/// <summary>
		/// Writes only when the object is valid and either checked out or new; every other case
		/// returns true without writing, and false comes only from a failed Update.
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

		public ReportingFolderRolePermissions Parent
		{
			get
			{
				OnAccess();
				return (ReportingFolderRolePermissions)(m_Parent);
			}
		}

		public ReportingFolderRolePermissionHistories History
		{
			get
			{
				// Each read asks the factory again instead of keeping the result in a field.
				return this.Root().Factory.CreateReportingFolderRolePermissionHistories(this.Root(), this);
			}
		}

		public Guid IDReportingFolder
		{
			get
			{
				OnAccess();
				return m_IDReportingFolder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange returns false, the value is dropped and the object is not marked
				// changed.
				if ((CanChange(true)))
				{
					this.m_IDReportingFolder = value;
					SetChanged();
				}
			}
		}

		public ReportingFolder ReportingFolder
		{
			get
			{
				// Guid.Empty stands for no folder, so the getter returns null without any lookup.
				if (m_IDReportingFolder != System.Guid.Empty)
				{
					// The Root cache is tried first; the database is queried only on a miss or
					// when the cached object is not a ReportingFolder.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingFolder);
					if (ic is ReportingFolder)
					{
						return (ReportingFolder)ic;
					}
					ReportingFolders parent = this.Root().Factory.CreateReportingFolders(null, this.IsReadOnly);
					// The id is upper-cased before it goes into the where clause, e.g. "3f2a…"
					// becomes "3F2A…".
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingFolder.ToString().ToUpper() + @"'");
					// A folder the query did not load gives whatever the collection indexer gives
					// for a missing key.
					return parent[m_IDReportingFolder];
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
						// Clearing the link stores Guid.Empty, which the getter then reports as
						// null.
						this.m_IDReportingFolder = System.Guid.Empty;
					}
					else
					{
						// A folder from another Root is refused, and both CosID values go into the
						// exception.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingFolder = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
