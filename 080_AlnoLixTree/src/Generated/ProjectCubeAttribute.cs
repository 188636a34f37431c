// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectCubeAttribute</c> represents a ProjectCubeAttribute.
	/// </summary>
	public partial class ProjectCubeAttribute : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE share one text; ObjectName and ObjectType return them.
		/// </summary>
		internal const string CLASSNAME = "ProjectCubeAttribute";
		internal const string OBJECT_TYPE = "ProjectCubeAttribute";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These eleven column names feed DataMembers, UpdateMember and the Property_ accessors.
		/// RefreshMember spells the same names as literals, so a rename has to change both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTALIAS = "IDProjectAlias";
		internal const string MEMBER_IDCUBE = "IDCube";
		internal const string MEMBER_CUBENAME = "CubeName";
		internal const string MEMBER_LASTACCESS = "LastAccess";
		internal const string MEMBER_DISPLAYLEVEL = "DisplayLevel";
		internal const string MEMBER_ISLISTRESULTCACHE = "IsListResultCache";
		internal const string MEMBER_IDPROJECTCACHETYPE = "IDProjectCacheType";
		internal const string MEMBER_REFRESHDEFINITION = "RefreshDefinition";
		internal const string MEMBER_XMLDEFAULTVIEW = "XMLDefaultView";
		internal const string MEMBER_ISATTRIBUTECACHE = "IsAttributeCache";

		/// <summary>
		/// m_ID identifies the row. The three Guid fields ending in Alias, CacheType and Cube hold
		/// links, and the first two of these are resolved to objects by their own properties.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDProjectAlias;
		private Guid m_IDCube;
		private string m_CubeName;
		private DateTime m_LastAccess;
		private int m_DisplayLevel;
		private bool m_IsListResultCache;
		private Guid m_IDProjectCacheType;
		private string m_RefreshDefinition;
		private string m_XMLDefaultView;
		private bool m_IsAttributeCache;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectAlias
		{
			get { return MEMBER_IDPROJECTALIAS; }
		}

		public static string Property_IDCube
		{
			get { return MEMBER_IDCUBE; }
		}

		public static string Property_CubeName
		{
			get { return MEMBER_CUBENAME; }
		}

		public static string Property_LastAccess
		{
			get { return MEMBER_LASTACCESS; }
		}

		public static string Property_DisplayLevel
		{
			get { return MEMBER_DISPLAYLEVEL; }
		}

		public static string Property_IsListResultCache
		{
			get { return MEMBER_ISLISTRESULTCACHE; }
		}

		public static string Property_IDProjectCacheType
		{
			get { return MEMBER_IDPROJECTCACHETYPE; }
		}

		public static string Property_RefreshDefinition
		{
			get { return MEMBER_REFRESHDEFINITION; }
		}

		public static string Property_XMLDefaultView
		{
			get { return MEMBER_XMLDEFAULTVIEW; }
		}

		public static string Property_IsAttributeCache
		{
			get { return MEMBER_ISATTRIBUTECACHE; }
		}

		/// <summary>
		/// A new collection is returned on each call, listing the columns in field order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTALIAS, MEMBER_IDCUBE, MEMBER_CUBENAME, MEMBER_LASTACCESS, MEMBER_DISPLAYLEVEL, MEMBER_ISLISTRESULTCACHE, MEMBER_IDPROJECTCACHETYPE, MEMBER_REFRESHDEFINITION, MEMBER_XMLDEFAULTVIEW, MEMBER_ISATTRIBUTECACHE};
		}

		protected internal ProjectCubeAttribute(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// With no name column, the display name is the ID's text form.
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
		/// Resets each data field to its type's default but keeps m_ID. For example, LastAccess
		/// becomes DateTime.MinValue and DisplayLevel becomes 0, the same values a DBNull row
		/// gives.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectAlias = default(Guid);
			m_IDCube = default(Guid);
			m_CubeName = default(string);
			m_LastAccess = default(DateTime);
			m_DisplayLevel = default(int);
			m_IsListResultCache = default(bool);
			m_IDProjectCacheType = default(Guid);
			m_RefreshDefinition = default(string);
			m_XMLDefaultView = default(string);
			m_IsAttributeCache = default(bool);
		}

		/// <summary>
		/// Maps DBNull to a default per type: null for text, DateTime.MinValue for LastAccess, 0
		/// for DisplayLevel and false for the two flags. The Guid columns go through
		/// DWConvertion.ToGuid, and every named column must exist in the row.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectAlias = DWConvertion.ToGuid(dr["IDProjectAlias"]);
			this.m_IDCube = DWConvertion.ToGuid(dr["IDCube"]);
			this.m_CubeName = dr["CubeName"] is DBNull ? null : dr["CubeName"].ToString();
			// A non-null LastAccess goes through Convert.ToDateTime, so a value that does not
			// convert throws here rather than becoming MinValue.
			this.m_LastAccess = dr["LastAccess"] is DBNull ? DateTime.MinValue : Convert.ToDateTime(dr["LastAccess"]);
			this.m_DisplayLevel = dr["DisplayLevel"] is DBNull ? 0 : Convert.ToInt32(dr["DisplayLevel"]);
			this.m_IsListResultCache = dr["IsListResultCache"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsListResultCache"]);
			this.m_IDProjectCacheType = DWConvertion.ToGuid(dr["IDProjectCacheType"]);
			this.m_RefreshDefinition = dr["RefreshDefinition"] is DBNull ? null : dr["RefreshDefinition"].ToString();
			this.m_XMLDefaultView = dr["XMLDefaultView"] is DBNull ? null : dr["XMLDefaultView"].ToString();
			this.m_IsAttributeCache = dr["IsAttributeCache"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsAttributeCache"]);
		}

		/// <summary>
		/// Every field is written at its column's index in arr, and dt must carry all eleven
		/// columns or IndexOf gives -1 and the write throws. Default values such as
		/// DateTime.MinValue are written as they are, not as DBNull.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTALIAS)] = m_IDProjectAlias;
			arr[dt.Columns.IndexOf(MEMBER_IDCUBE)] = m_IDCube;
			arr[dt.Columns.IndexOf(MEMBER_CUBENAME)] = m_CubeName;
			// A LastAccess that was DBNull when read goes back as DateTime.MinValue, because
			// RefreshMember stored that default.
			arr[dt.Columns.IndexOf(MEMBER_LASTACCESS)] = m_LastAccess;
			arr[dt.Columns.IndexOf(MEMBER_DISPLAYLEVEL)] = m_DisplayLevel;
			arr[dt.Columns.IndexOf(MEMBER_ISLISTRESULTCACHE)] = m_IsListResultCache;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCACHETYPE)] = m_IDProjectCacheType;
			arr[dt.Columns.IndexOf(MEMBER_REFRESHDEFINITION)] = m_RefreshDefinition;
			arr[dt.Columns.IndexOf(MEMBER_XMLDEFAULTVIEW)] = m_XMLDefaultView;
			arr[dt.Columns.IndexOf(MEMBER_ISATTRIBUTECACHE)] = m_IsAttributeCache;
		}

		/// <summary>
		/// Saves only a valid object that is checked out or new. It returns false only when Update
		/// fails, and no child collection is saved here.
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

		public ProjectCubeAttributes Parent
		{
			get
			{
				OnAccess();
				return (ProjectCubeAttributes)(m_Parent);
			}
		}

		/// <summary>
		/// Each read asks the factory for a new history collection built from this object's root
		/// and this object, so keep the result when it is used more than once.
		/// </summary>
		public ProjectCubeAttributeHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectCubeAttributeHistories(this.Root(), this);
			}
		}

		public Guid IDProjectAlias
		{
			get
			{
				OnAccess();
				return m_IDProjectAlias;
			}
			set
			{
				// OnAccess runs before the change only when the root allows it. A refusal from
				// CanChange(true) drops the value without an error, and SetChanged marks an
				// accepted edit. The later setters follow the same steps.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectAlias = value;
					SetChanged();
				}
			}
		}

		public ProjectAlias ProjectAlias
		{
			get
			{
				// Guid.Empty gives null. Otherwise the root cache is tried first. When the cached
				// entry is not a ProjectAlias, a ProjectAliass collection without a parent is
				// loaded with a filter on the upper-cased ID and indexed by that ID.
				if (m_IDProjectAlias != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectAlias);
					if (ic is ProjectAlias)
					{
						return (ProjectAlias)ic;
					}
					ProjectAliass parent = this.Root().Factory.CreateProjectAliass(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectAlias.ToString().ToUpper() + @"'");
					return parent[m_IDProjectAlias];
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
					// Null unlinks by storing Guid.Empty.
					if (value == null)
					{
						this.m_IDProjectAlias = System.Guid.Empty;
					}
					else
					{
						// An alias from another root throws before the field changes, so the link
						// stays within one root.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectAlias = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDCube
		{
			get
			{
				OnAccess();
				return m_IDCube;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDCube = value;
					SetChanged();
				}
			}
		}

		public string CubeName
		{
			get
			{
				OnAccess();
				return m_CubeName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_CubeName = value;
					SetChanged();
				}
			}
		}

		public DateTime LastAccess
		{
			get
			{
				OnAccess();
				return m_LastAccess;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_LastAccess = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Any int is accepted here; the setter applies no range check.
		/// </summary>
		public int DisplayLevel
		{
			get
			{
				OnAccess();
				return m_DisplayLevel;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DisplayLevel = value;
					SetChanged();
				}
			}
		}

		public bool IsListResultCache
		{
			get
			{
				OnAccess();
				return m_IsListResultCache;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsListResultCache = value;
					SetChanged();
				}
			}
		}

		public Guid IDProjectCacheType
		{
			get
			{
				OnAccess();
				return m_IDProjectCacheType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectCacheType = value;
					SetChanged();
				}
			}
		}

		public ProjectCacheType ProjectCacheType
		{
			get
			{
				// Resolves the cache type in the same way as ProjectAlias: an empty link gives
				// null, the cache is tried next, and a filtered ProjectCacheTypes collection is
				// loaded on a miss.
				if (m_IDProjectCacheType != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectCacheType);
					if (ic is ProjectCacheType)
					{
						return (ProjectCacheType)ic;
					}
					ProjectCacheTypes parent = this.Root().Factory.CreateProjectCacheTypes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectCacheType.ToString().ToUpper() + @"'");
					return parent[m_IDProjectCacheType];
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
					// Null stores Guid.Empty, and a cache type from another root throws
					// InconsistentMemberPropertyException.
					if (value == null)
					{
						this.m_IDProjectCacheType = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectCacheType = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public string RefreshDefinition
		{
			get
			{
				OnAccess();
				return m_RefreshDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_RefreshDefinition = value;
					SetChanged();
				}
			}
		}

		public string XMLDefaultView
		{
			get
			{
				OnAccess();
				return m_XMLDefaultView;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLDefaultView = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Like IsListResultCache, this flag reads as false when its column held DBNull, so false
		/// alone does not show whether a value was stored.
		/// </summary>
		public bool IsAttributeCache
		{
			get
			{
				OnAccess();
				return m_IsAttributeCache;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsAttributeCache = value;
					SetChanged();
				}
			}
		}
	}
}
