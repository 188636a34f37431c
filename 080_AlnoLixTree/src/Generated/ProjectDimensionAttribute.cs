// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectDimensionAttribute</c> represents a ProjectDimensionAttribute.
	/// </summary>
	public partial class ProjectDimensionAttribute : DataObjectBase
	{
		/// <summary>
		/// Type-name constants returned by ObjectType() and by the static ObjectName().
		/// </summary>
		internal const string CLASSNAME = "ProjectDimensionAttribute";
		internal const string OBJECT_TYPE = "ProjectDimensionAttribute";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names used by DataMembers() and UpdateMember(). RefreshMember() repeats them as
		/// string literals, so a rename has to change both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTALIAS = "IDProjectAlias";
		internal const string MEMBER_IDDIMENSION = "IDDimension";
		internal const string MEMBER_CUBENAME = "CubeName";
		internal const string MEMBER_DIMENSIONNAME = "DimensionName";
		internal const string MEMBER_LASTACCESS = "LastAccess";
		internal const string MEMBER_DISPLAYLEVEL = "DisplayLevel";
		internal const string MEMBER_ISATTRIBUTECACHE = "IsAttributeCache";
		internal const string MEMBER_PRIMARYATTRIBUTECUBENAME = "PrimaryAttributeCubeName";
		internal const string MEMBER_PRIMARYATTRIBUTEFIELDNAME = "PrimaryAttributeFieldName";
		internal const string MEMBER_SECONDARYATTRIBUTECUBENAME = "SecondaryAttributeCubeName";
		internal const string MEMBER_SECONDARYATTRIBUTEFIELDNAME = "SecondaryAttributeFieldName";
		internal const string MEMBER_IDPROJECTCACHETYPE = "IDProjectCacheType";
		internal const string MEMBER_REFRESHDEFINITION = "RefreshDefinition";

		private Guid m_ID;
		private Guid m_IDProjectAlias;
		private Guid m_IDDimension;
		private string m_CubeName;
		private string m_DimensionName;
		/// <summary>
		/// DateTime.MinValue stands for no value here. RefreshMember() maps a DBNull LastAccess to
		/// it, and Clear() sets default(DateTime), which is the same value.
		/// </summary>
		private DateTime m_LastAccess;
		private int m_DisplayLevel;
		private bool m_IsAttributeCache;
		private string m_PrimaryAttributeCubeName;
		private string m_PrimaryAttributeFieldName;
		private string m_SecondaryAttributeCubeName;
		private string m_SecondaryAttributeFieldName;
		private Guid m_IDProjectCacheType;
		private string m_RefreshDefinition;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectAlias
		{
			get { return MEMBER_IDPROJECTALIAS; }
		}

		public static string Property_IDDimension
		{
			get { return MEMBER_IDDIMENSION; }
		}

		public static string Property_CubeName
		{
			get { return MEMBER_CUBENAME; }
		}

		public static string Property_DimensionName
		{
			get { return MEMBER_DIMENSIONNAME; }
		}

		public static string Property_LastAccess
		{
			get { return MEMBER_LASTACCESS; }
		}

		public static string Property_DisplayLevel
		{
			get { return MEMBER_DISPLAYLEVEL; }
		}

		public static string Property_IsAttributeCache
		{
			get { return MEMBER_ISATTRIBUTECACHE; }
		}

		public static string Property_PrimaryAttributeCubeName
		{
			get { return MEMBER_PRIMARYATTRIBUTECUBENAME; }
		}

		public static string Property_PrimaryAttributeFieldName
		{
			get { return MEMBER_PRIMARYATTRIBUTEFIELDNAME; }
		}

		public static string Property_SecondaryAttributeCubeName
		{
			get { return MEMBER_SECONDARYATTRIBUTECUBENAME; }
		}

		public static string Property_SecondaryAttributeFieldName
		{
			get { return MEMBER_SECONDARYATTRIBUTEFIELDNAME; }
		}

		public static string Property_IDProjectCacheType
		{
			get { return MEMBER_IDPROJECTCACHETYPE; }
		}

		public static string Property_RefreshDefinition
		{
			get { return MEMBER_REFRESHDEFINITION; }
		}

		/// <summary>
		/// Builds a new collection on every call, holding all 14 column names in field order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTALIAS, MEMBER_IDDIMENSION, MEMBER_CUBENAME, MEMBER_DIMENSIONNAME, MEMBER_LASTACCESS, MEMBER_DISPLAYLEVEL, MEMBER_ISATTRIBUTECACHE, MEMBER_PRIMARYATTRIBUTECUBENAME, MEMBER_PRIMARYATTRIBUTEFIELDNAME, MEMBER_SECONDARYATTRIBUTECUBENAME, MEMBER_SECONDARYATTRIBUTEFIELDNAME, MEMBER_IDPROJECTCACHETYPE, MEMBER_REFRESHDEFINITION};
		}

		/// <summary>
		/// Only the base constructor runs, so every field keeps its default until RefreshMember()
		/// or a setter fills it.
		/// </summary>
		protected internal ProjectDimensionAttribute(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no name column, so after OnAccess() the key text from m_ID.ToString() serves as
		/// the name, in lower-case hyphenated form.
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
		/// Calls base.Clear() first, then resets the 13 data fields other than m_ID. LastAccess
		/// becomes DateTime.MinValue, which matches how RefreshMember() reads a DBNull.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectAlias = default(Guid);
			m_IDDimension = default(Guid);
			m_CubeName = default(string);
			m_DimensionName = default(string);
			m_LastAccess = default(DateTime);
			m_DisplayLevel = default(int);
			m_IsAttributeCache = default(bool);
			m_PrimaryAttributeCubeName = default(string);
			m_PrimaryAttributeFieldName = default(string);
			m_SecondaryAttributeCubeName = default(string);
			m_SecondaryAttributeFieldName = default(string);
			m_IDProjectCacheType = default(Guid);
			m_RefreshDefinition = default(string);
		}

		/// <summary>
		/// Copies a row by column name. Text becomes null on DBNull, DisplayLevel becomes 0, and
		/// IsAttributeCache becomes false, or otherwise goes through DWConvertion.ToBoolean. The
		/// three Guid columns are passed to DWConvertion.ToGuid with no DBNull check here.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectAlias = DWConvertion.ToGuid(dr["IDProjectAlias"]);
			this.m_IDDimension = DWConvertion.ToGuid(dr["IDDimension"]);
			this.m_CubeName = dr["CubeName"] is DBNull ? null : dr["CubeName"].ToString();
			this.m_DimensionName = dr["DimensionName"] is DBNull ? null : dr["DimensionName"].ToString();
			// Convert.ToDateTime also accepts text, parsed with the current culture, and text it
			// cannot parse throws FormatException.
			this.m_LastAccess = dr["LastAccess"] is DBNull ? DateTime.MinValue : Convert.ToDateTime(dr["LastAccess"]);
			this.m_DisplayLevel = dr["DisplayLevel"] is DBNull ? 0 : Convert.ToInt32(dr["DisplayLevel"]);
			this.m_IsAttributeCache = dr["IsAttributeCache"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsAttributeCache"]);
			this.m_PrimaryAttributeCubeName = dr["PrimaryAttributeCubeName"] is DBNull ? null : dr["PrimaryAttributeCubeName"].ToString();
			this.m_PrimaryAttributeFieldName = dr["PrimaryAttributeFieldName"] is DBNull ? null : dr["PrimaryAttributeFieldName"].ToString();
			this.m_SecondaryAttributeCubeName = dr["SecondaryAttributeCubeName"] is DBNull ? null : dr["SecondaryAttributeCubeName"].ToString();
			this.m_SecondaryAttributeFieldName = dr["SecondaryAttributeFieldName"] is DBNull ? null : dr["SecondaryAttributeFieldName"].ToString();
			this.m_IDProjectCacheType = DWConvertion.ToGuid(dr["IDProjectCacheType"]);
			this.m_RefreshDefinition = dr["RefreshDefinition"] is DBNull ? null : dr["RefreshDefinition"].ToString();
		}

		/// <summary>
		/// Writes fields into arr at the positions found by column name in dt. A column missing
		/// from dt gives IndexOf -1 and then an IndexOutOfRangeException. A LastAccess loaded from
		/// DBNull is written back as DateTime.MinValue, not as DBNull.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTALIAS)] = m_IDProjectAlias;
			arr[dt.Columns.IndexOf(MEMBER_IDDIMENSION)] = m_IDDimension;
			arr[dt.Columns.IndexOf(MEMBER_CUBENAME)] = m_CubeName;
			arr[dt.Columns.IndexOf(MEMBER_DIMENSIONNAME)] = m_DimensionName;
			arr[dt.Columns.IndexOf(MEMBER_LASTACCESS)] = m_LastAccess;
			arr[dt.Columns.IndexOf(MEMBER_DISPLAYLEVEL)] = m_DisplayLevel;
			arr[dt.Columns.IndexOf(MEMBER_ISATTRIBUTECACHE)] = m_IsAttributeCache;
			arr[dt.Columns.IndexOf(MEMBER_PRIMARYATTRIBUTECUBENAME)] = m_PrimaryAttributeCubeName;
			arr[dt.Columns.IndexOf(MEMBER_PRIMARYATTRIBUTEFIELDNAME)] = m_PrimaryAttributeFieldName;
			arr[dt.Columns.IndexOf(MEMBER_SECONDARYATTRIBUTECUBENAME)] = m_SecondaryAttributeCubeName;
			arr[dt.Columns.IndexOf(MEMBER_SECONDARYATTRIBUTEFIELDNAME)] = m_SecondaryAttributeFieldName;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTCACHETYPE)] = m_IDProjectCacheType;
			arr[dt.Columns.IndexOf(MEMBER_REFRESHDEFINITION)] = m_RefreshDefinition;
		}

		/// <summary>
		/// Follows the same save rule as the other classes here: Update() runs only for a valid
		/// object that is checked out or new, and a false result from it is returned.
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
		/// Casts m_Parent; null passes through, and a parent of another type throws
		/// InvalidCastException.
		/// </summary>
		public ProjectDimensionAttributes Parent
		{
			get
			{
				OnAccess();
				return (ProjectDimensionAttributes)(m_Parent);
			}
		}

		/// <summary>
		/// Created by the factory from Root() and this object each time the property is read.
		/// </summary>
		public ProjectDimensionAttributeHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectDimensionAttributeHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Raw key of the owning alias; the ProjectAlias property resolves it.
		/// </summary>
		public Guid IDProjectAlias
		{
			get
			{
				OnAccess();
				return m_IDProjectAlias;
			}
			set
			{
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

		/// <summary>
		/// Uses the same cache-then-query lookup as ProjectDataSource.Project, over ProjectAliass
		/// with the upper-cased key in the filter. Guid.Empty returns null without any lookup, and
		/// this getter does not call OnAccess().
		/// </summary>
		public ProjectAlias ProjectAlias
		{
			get
			{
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
			// Null stores Guid.Empty. An alias from another Root() throws
			// InconsistentMemberPropertyException before the field changes; otherwise only its
			// Identification() is stored.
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
						this.m_IDProjectAlias = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectAlias = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// No navigation property in this class resolves IDDimension; it is stored and saved as a
		/// plain Guid.
		/// </summary>
		public Guid IDDimension
		{
			get
			{
				OnAccess();
				return m_IDDimension;
			}
			// As with every setter here, OnAccess() runs only when
			// Root().AllowSetterToRefreshMember is true, and a false CanChange(true) drops the
			// value without an error.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDimension = value;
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

		public string DimensionName
		{
			get
			{
				OnAccess();
				return m_DimensionName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DimensionName = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The getter only returns the stored value; no code in this class updates LastAccess when
		/// the object is read.
		/// </summary>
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
		/// A plain int with no range check; a DBNull column loads as 0.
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

		/// <summary>
		/// The primary and secondary cube and field names are four independent strings. No code
		/// here requires a field name to come with its cube name.
		/// </summary>
		public string PrimaryAttributeCubeName
		{
			get
			{
				OnAccess();
				return m_PrimaryAttributeCubeName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PrimaryAttributeCubeName = value;
					SetChanged();
				}
			}
		}

		public string PrimaryAttributeFieldName
		{
			get
			{
				OnAccess();
				return m_PrimaryAttributeFieldName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_PrimaryAttributeFieldName = value;
					SetChanged();
				}
			}
		}

		public string SecondaryAttributeCubeName
		{
			get
			{
				OnAccess();
				return m_SecondaryAttributeCubeName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SecondaryAttributeCubeName = value;
					SetChanged();
				}
			}
		}

		public string SecondaryAttributeFieldName
		{
			get
			{
				OnAccess();
				return m_SecondaryAttributeFieldName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SecondaryAttributeFieldName = value;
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

		/// <summary>
		/// Resolved through ProjectCacheTypes, using the same lookup and same-root setter rule as
		/// ProjectAlias.
		/// </summary>
		public ProjectCacheType ProjectCacheType
		{
			get
			{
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

		/// <summary>
		/// Kept as text only; nothing in this class parses RefreshDefinition.
		/// </summary>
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
	}
}
