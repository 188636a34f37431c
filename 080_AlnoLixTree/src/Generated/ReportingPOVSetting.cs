// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ReportingPOVSetting</c> represents a ReportingPOVSetting.
	/// </summary>
	public partial class ReportingPOVSetting : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text. ObjectName returns the first and
		/// ObjectType returns the second, so changing only one of them makes the two disagree.
		/// </summary>
		internal const string CLASSNAME = "ReportingPOVSetting";
		internal const string OBJECT_TYPE = "ReportingPOVSetting";
		/// <summary>
		/// IsSsoMember returns this constant, so every ReportingPOVSetting reports false.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These strings are column names. UpdateMember finds array slots through these constants,
		/// but RefreshMember reads the DataRow with its own string literals, so renaming a column
		/// means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_IDREPORTINGTREEITEM = "IDReportingTreeItem";
		internal const string MEMBER_IDREPORTINGPOV = "IDReportingPOV";
		internal const string MEMBER_IDPROJECTLIST = "IDProjectList";
		internal const string MEMBER_IDPROJECTVARIABLE = "IDProjectVariable";
		internal const string MEMBER_IDREPORTINGPOVLAYOUT = "IDReportingPOVLayout";
		internal const string MEMBER_IDPROJECTNAMESHAREDSTRING = "IDProjectNameSharedString";
		internal const string MEMBER_ALIASVALUE = "AliasValue";
		internal const string MEMBER_VALUE = "Value";
		internal const string MEMBER_LIST = "List";
		internal const string MEMBER_LISTVALUE = "ListValue";
		internal const string MEMBER_ISEMPTY = "IsEmpty";
		internal const string MEMBER_ISLISTEMPTY = "IsListEmpty";
		internal const string MEMBER_ISHIDDEN = "IsHidden";

		/// <summary>
		/// The key of the object: Identification, IdentificationColumn and the read-only ID
		/// property all go through this field.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// Starts as an empty string, but Clear sets it to null and RefreshMember stores null for a
		/// DBNull column, so Name can be null after either call.
		/// </summary>
		private string m_Name = "";
		/// <summary>
		/// Reference fields for related rows. Guid.Empty stands for no target, and the
		/// object-valued properties return null for it without any lookup.
		/// </summary>
		private Guid m_IDReportingTreeItem;
		private Guid m_IDReportingPOV;
		private Guid m_IDProjectList;
		private Guid m_IDProjectVariable;
		private Guid m_IDReportingPOVLayout;
		private Guid m_IDProjectNameSharedString;
		/// <summary>
		/// Unlike m_Name these have no initializer, so they are null until RefreshMember or a
		/// setter assigns them.
		/// </summary>
		private string m_AliasValue;
		private string m_Value;
		private string m_List;
		private string m_ListValue;
		/// <summary>
		/// RefreshMember reads a DBNull column as false, so a stored null and a stored false look
		/// the same here.
		/// </summary>
		private bool m_IsEmpty;
		private bool m_IsListEmpty;
		private bool m_IsHidden;

		/// <summary>
		/// The Property_* accessors make the internal column-name constants readable from outside
		/// the assembly.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_IDReportingTreeItem
		{
			get { return MEMBER_IDREPORTINGTREEITEM; }
		}

		public static string Property_IDReportingPOV
		{
			get { return MEMBER_IDREPORTINGPOV; }
		}

		public static string Property_IDProjectList
		{
			get { return MEMBER_IDPROJECTLIST; }
		}

		public static string Property_IDProjectVariable
		{
			get { return MEMBER_IDPROJECTVARIABLE; }
		}

		public static string Property_IDReportingPOVLayout
		{
			get { return MEMBER_IDREPORTINGPOVLAYOUT; }
		}

		public static string Property_IDProjectNameSharedString
		{
			get { return MEMBER_IDPROJECTNAMESHAREDSTRING; }
		}

		public static string Property_AliasValue
		{
			get { return MEMBER_ALIASVALUE; }
		}

		public static string Property_Value
		{
			get { return MEMBER_VALUE; }
		}

		public static string Property_List
		{
			get { return MEMBER_LIST; }
		}

		public static string Property_ListValue
		{
			get { return MEMBER_LISTVALUE; }
		}

		public static string Property_IsEmpty
		{
			get { return MEMBER_ISEMPTY; }
		}

		public static string Property_IsListEmpty
		{
			get { return MEMBER_ISLISTEMPTY; }
		}

		public static string Property_IsHidden
		{
			get { return MEMBER_ISHIDDEN; }
		}

		/// <summary>
		/// Builds a new collection on each call, so a caller may change it freely. It holds the 15
		/// column names in the same order as the constants above.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_IDREPORTINGTREEITEM, MEMBER_IDREPORTINGPOV, MEMBER_IDPROJECTLIST, MEMBER_IDPROJECTVARIABLE, MEMBER_IDREPORTINGPOVLAYOUT, MEMBER_IDPROJECTNAMESHAREDSTRING, MEMBER_ALIASVALUE, MEMBER_VALUE, MEMBER_LIST, MEMBER_LISTVALUE, MEMBER_ISEMPTY, MEMBER_ISLISTEMPTY, MEMBER_ISHIDDEN};
		}

		protected internal ReportingPOVSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}

		public override System.Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Writes m_ID only. Unlike the public setters it neither checks CanChange nor calls
		/// SetChanged.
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
		/// Calls OnAccess before reading m_Name, just as the Name getter does. The result is null
		/// when the Name column was DBNull.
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

		protected internal override void Clear()
		{
			// base.Clear runs first, then every member field except m_ID is reset, so the object
			// keeps its Identification after Clear.
			base.Clear();
			// default(string) is null, not the empty string that the field initializer uses.
			m_Name = default(string);
			m_IDReportingTreeItem = default(Guid);
			m_IDReportingPOV = default(Guid);
			m_IDProjectList = default(Guid);
			m_IDProjectVariable = default(Guid);
			m_IDReportingPOVLayout = default(Guid);
			m_IDProjectNameSharedString = default(Guid);
			m_AliasValue = default(string);
			m_Value = default(string);
			m_List = default(string);
			m_ListValue = default(string);
			m_IsEmpty = default(bool);
			m_IsListEmpty = default(bool);
			m_IsHidden = default(bool);
		}

		/// <summary>
		/// Every column is read by name through the DataRow indexer, which throws ArgumentException
		/// when the row lacks that column.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Guid columns go straight to DWConvertion.ToGuid with no DBNull test, unlike the
			// string and bool columns below.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			// A DBNull column becomes null, and any other value becomes its ToString text.
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_IDReportingTreeItem = DWConvertion.ToGuid(dr["IDReportingTreeItem"]);
			this.m_IDReportingPOV = DWConvertion.ToGuid(dr["IDReportingPOV"]);
			this.m_IDProjectList = DWConvertion.ToGuid(dr["IDProjectList"]);
			this.m_IDProjectVariable = DWConvertion.ToGuid(dr["IDProjectVariable"]);
			this.m_IDReportingPOVLayout = DWConvertion.ToGuid(dr["IDReportingPOVLayout"]);
			this.m_IDProjectNameSharedString = DWConvertion.ToGuid(dr["IDProjectNameSharedString"]);
			this.m_AliasValue = dr["AliasValue"] is DBNull ? null : dr["AliasValue"].ToString();
			this.m_Value = dr["Value"] is DBNull ? null : dr["Value"].ToString();
			this.m_List = dr["List"] is DBNull ? null : dr["List"].ToString();
			this.m_ListValue = dr["ListValue"] is DBNull ? null : dr["ListValue"].ToString();
			// A DBNull column becomes false, and anything else goes through
			// DWConvertion.ToBoolean.
			this.m_IsEmpty = dr["IsEmpty"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsEmpty"]);
			this.m_IsListEmpty = dr["IsListEmpty"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsListEmpty"]);
			this.m_IsHidden = dr["IsHidden"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsHidden"]);
		}

		/// <summary>
		/// Each value lands at the index its column has in dt. arr must therefore be at least as
		/// long as the table's column list, and a column missing from dt gives IndexOf -1, so
		/// writing there throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGTREEITEM)] = m_IDReportingTreeItem;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPOV)] = m_IDReportingPOV;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTLIST)] = m_IDProjectList;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTVARIABLE)] = m_IDProjectVariable;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGPOVLAYOUT)] = m_IDReportingPOVLayout;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTNAMESHAREDSTRING)] = m_IDProjectNameSharedString;
			arr[dt.Columns.IndexOf(MEMBER_ALIASVALUE)] = m_AliasValue;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
			arr[dt.Columns.IndexOf(MEMBER_LIST)] = m_List;
			arr[dt.Columns.IndexOf(MEMBER_LISTVALUE)] = m_ListValue;
			arr[dt.Columns.IndexOf(MEMBER_ISEMPTY)] = m_IsEmpty;
			arr[dt.Columns.IndexOf(MEMBER_ISLISTEMPTY)] = m_IsListEmpty;
			arr[dt.Columns.IndexOf(MEMBER_ISHIDDEN)] = m_IsHidden;
		}

		/// <summary>
		/// Returns false only when the object is valid, checked out or new, and
		/// Update(throwException) fails. Every other case returns true, including an invalid
		/// object, which is skipped.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if ((this.IsCheckedout || this.IsNew))
				{
					// A failed Update ends the method at once with false.
					if (!(Update(throwException)))
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Unlike the other getters this one skips OnAccess and returns the field as it is.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Calls OnAccess, then casts the stored base-class parent to the typed collection.
		/// </summary>
		public ReportingPOVSettings Parent
		{
			get
			{
				OnAccess();
				return (ReportingPOVSettings)(m_Parent);
			}
		}

		/// <summary>
		/// Asks the factory for a new history collection on each access, passing Root and this
		/// object. Keep the reference when reading it more than once.
		/// </summary>
		public ReportingPOVSettingHistories History
		{
			get
			{
				return this.Root().Factory.CreateReportingPOVSettingHistories(this.Root(), this);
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
				// Setters call OnAccess only while the Root's AllowSetterToRefreshMember is true.
				// Otherwise the field is written without it.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange(true) returns false the value is dropped without any exception
				// and the object is not marked changed.
				if ((CanChange(true)))
				{
					this.m_Name = value;
					// SetChanged follows the field write, even when the new value equals the old
					// one.
					SetChanged();
				}
			}
		}

		public Guid IDReportingTreeItem
		{
			get
			{
				OnAccess();
				return m_IDReportingTreeItem;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingTreeItem = value;
					SetChanged();
				}
			}
		}

		public Guid IDReportingPOV
		{
			get
			{
				OnAccess();
				return m_IDReportingPOV;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingPOV = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null for Guid.Empty. Otherwise it returns the cached object when that object is
		/// a ReportingPOV, and if not, it loads a collection filtered on the ID and indexes it by
		/// the same Guid. This getter reads m_IDReportingPOV directly and skips OnAccess.
		/// </summary>
		public ReportingPOV ReportingPOV
		{
			get
			{
				if (m_IDReportingPOV != System.Guid.Empty)
				{
					// A cache entry of some other type is not returned; the code falls through to
					// the query below.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingPOV);
					if (ic is ReportingPOV)
					{
						return (ReportingPOV)ic;
					}
					// The collection has no parent and takes this object's read-only flag, so the
					// loaded object is read-only exactly when this one is.
					ReportingPOVs parent = this.Root().Factory.CreateReportingPOVs(null, this.IsReadOnly);
					// Guid.ToString writes lowercase hex digits, and ToUpper turns a to f into A
					// to F before the ID is put into the filter text.
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingPOV.ToString().ToUpper() + @"'");
					return parent[m_IDReportingPOV];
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
					// Assigning null clears the reference to Guid.Empty.
					if (value == null)
					{
						this.m_IDReportingPOV = System.Guid.Empty;
					}
					else
					{
						// The Root check throws before the field changes, so a rejected value
						// leaves the old ID in place and SetChanged is not called.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingPOV = value.Identification();
					}
					// Runs for both the null and the non-null case.
					SetChanged();
				}
			}
		}

		public Guid IDProjectList
		{
			get
			{
				OnAccess();
				return m_IDProjectList;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectList = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Follows the ReportingPOV pattern: Guid.Empty gives null, then the cache is tried, then a
		/// filtered ProjectLists collection is indexed by the ID.
		/// </summary>
		public ProjectList ProjectList
		{
			get
			{
				if (m_IDProjectList != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectList);
					if (ic is ProjectList)
					{
						return (ProjectList)ic;
					}
					ProjectLists parent = this.Root().Factory.CreateProjectLists(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectList.ToString().ToUpper() + @"'");
					return parent[m_IDProjectList];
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
					// Null clears the ID, and an object from another Root throws before anything
					// is stored.
					if (value == null)
					{
						this.m_IDProjectList = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectList = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDProjectVariable
		{
			get
			{
				OnAccess();
				return m_IDProjectVariable;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectVariable = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Follows the same pattern for ProjectVariable: no lookup for Guid.Empty, cache first,
		/// then a collection filtered on the upper-cased ID.
		/// </summary>
		public ProjectVariable ProjectVariable
		{
			get
			{
				if (m_IDProjectVariable != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectVariable);
					if (ic is ProjectVariable)
					{
						return (ProjectVariable)ic;
					}
					ProjectVariables parent = this.Root().Factory.CreateProjectVariables(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectVariable.ToString().ToUpper() + @"'");
					return parent[m_IDProjectVariable];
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
						this.m_IDProjectVariable = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectVariable = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDReportingPOVLayout
		{
			get
			{
				OnAccess();
				return m_IDReportingPOVLayout;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDReportingPOVLayout = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Follows the same pattern for ReportingPOVLayout, with this object's read-only flag
		/// passed to the new collection.
		/// </summary>
		public ReportingPOVLayout ReportingPOVLayout
		{
			get
			{
				if (m_IDReportingPOVLayout != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDReportingPOVLayout);
					if (ic is ReportingPOVLayout)
					{
						return (ReportingPOVLayout)ic;
					}
					ReportingPOVLayouts parent = this.Root().Factory.CreateReportingPOVLayouts(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDReportingPOVLayout.ToString().ToUpper() + @"'");
					return parent[m_IDReportingPOVLayout];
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
						this.m_IDReportingPOVLayout = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDReportingPOVLayout = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Only the raw Guid is exposed for this reference; there is no object-valued property for
		/// it here.
		/// </summary>
		public Guid IDProjectNameSharedString
		{
			get
			{
				OnAccess();
				return m_IDProjectNameSharedString;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectNameSharedString = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// String setters take null without any check, and UpdateMember then writes that null into
		/// the row array.
		/// </summary>
		public string AliasValue
		{
			get
			{
				OnAccess();
				return m_AliasValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AliasValue = value;
					SetChanged();
				}
			}
		}

		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Value = value;
					SetChanged();
				}
			}
		}

		public string List
		{
			get
			{
				OnAccess();
				return m_List;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_List = value;
					SetChanged();
				}
			}
		}

		public string ListValue
		{
			get
			{
				OnAccess();
				return m_ListValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ListValue = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// IsEmpty is a stored column of its own, written by its setter and by RefreshMember. It is
		/// not worked out from Value.
		/// </summary>
		public bool IsEmpty
		{
			get
			{
				OnAccess();
				return m_IsEmpty;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsEmpty = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// IsListEmpty is likewise stored as its own column and is not worked out from List or
		/// ListValue.
		/// </summary>
		public bool IsListEmpty
		{
			get
			{
				OnAccess();
				return m_IsListEmpty;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsListEmpty = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// IsHidden is also stored as its own column and read as false when the column is DBNull.
		/// </summary>
		public bool IsHidden
		{
			get
			{
				OnAccess();
				return m_IsHidden;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsHidden = value;
					SetChanged();
				}
			}
		}
	}
}
