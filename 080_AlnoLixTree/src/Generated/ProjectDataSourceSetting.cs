// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectDataSourceSetting</c> represents a ProjectDataSourceSetting.
	/// </summary>
	public partial class ProjectDataSourceSetting : DataObjectBase
	{
		internal const string CLASSNAME = "ProjectDataSourceSetting";
		internal const string OBJECT_TYPE = "ProjectDataSourceSetting";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		/// <summary>
		/// Foreign key to the owning ProjectDataSource. The ProjectDataSource property below and
		/// that parent's ProjectDataSourceSettings filter both match on it.
		/// </summary>
		internal const string MEMBER_IDPROJECTDATASOURCE = "IDProjectDataSource";

		private Guid m_ID;
		private Guid m_IDProjectDataSource;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectDataSource
		{
			get { return MEMBER_IDPROJECTDATASOURCE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTDATASOURCE};
		}

		protected internal ProjectDataSourceSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// This type has no name column, so after OnAccess() the identification name is the key in
		/// Guid's default lower-case format, for example a1b2c3d4-0000-4e5f-9abc-def012345678.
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
		/// After base.Clear(), only IDProjectDataSource is reset; m_ID keeps its value.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectDataSource = default(Guid);
		}

		/// <summary>
		/// Both columns are read by name and passed to DWConvertion.ToGuid. A column missing from
		/// the row makes the DataRow indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectDataSource = DWConvertion.ToGuid(dr["IDProjectDataSource"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTDATASOURCE)] = m_IDProjectDataSource;
		}

		/// <summary>
		/// Follows the same save rule as ProjectDataSource: one Update() only when the object is
		/// valid and either checked out or new, and the recursive flag is not read.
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
		/// Casts m_Parent; a null parent gives null, and a parent of another type throws
		/// InvalidCastException.
		/// </summary>
		public ProjectDataSourceSettings Parent
		{
			get
			{
				OnAccess();
				return (ProjectDataSourceSettings)(m_Parent);
			}
		}

		/// <summary>
		/// Built by the factory from Root() and this object on every read; no instance is kept in
		/// this class.
		/// </summary>
		public ProjectDataSourceSettingHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectDataSourceSettingHistories(this.Root(), this);
			}
		}

		public Guid IDProjectDataSource
		{
			get
			{
				OnAccess();
				return m_IDProjectDataSource;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectDataSource = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves IDProjectDataSource through the cache first, then through a ProjectDataSources
		/// query filtered on the upper-cased key, and Guid.Empty gives null. The setter rejects an
		/// object from another Root() with InconsistentMemberPropertyException and otherwise stores
		/// only its key.
		/// </summary>
		public ProjectDataSource ProjectDataSource
		{
			get
			{
				if (m_IDProjectDataSource != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectDataSource);
					if (ic is ProjectDataSource)
					{
						return (ProjectDataSource)ic;
					}
					ProjectDataSources parent = this.Root().Factory.CreateProjectDataSources(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectDataSource.ToString().ToUpper() + @"'");
					return parent[m_IDProjectDataSource];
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
						this.m_IDProjectDataSource = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectDataSource = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
