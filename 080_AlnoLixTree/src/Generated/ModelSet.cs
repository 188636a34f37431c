// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelSet</c> represents a ModelSet.
	/// </summary>
	public partial class ModelSet : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text. ObjectName returns the first and
		/// ObjectType the second. ObjectType is also what a history collection passes to its query,
		/// together with the upper-cased ID.
		/// </summary>
		internal const string CLASSNAME = "ModelSet";
		internal const string OBJECT_TYPE = "ModelSet";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These twelve column names feed DataMembers, UpdateMember and the static Property_
		/// accessors. RefreshMember spells the same names as string literals, so renaming a column
		/// means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELDIMENSION = "IDModelDimension";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_USESQLLIST = "UseSQLList";
		internal const string MEMBER_IDMODELSQLLIST = "IDModelSQLList";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_USEOFFLINE = "UseOffline";
		internal const string MEMBER_FLATENTRY = "FlatEntry";
		internal const string MEMBER_ISNAVIGATION = "IsNavigation";
		internal const string MEMBER_ISRECURSIVE = "IsRecursive";
		internal const string MEMBER_RECURSIVEMEMBER = "RecursiveMember";

		/// <summary>
		/// m_ID is the identity: Identification, ID and the ID column all read it. Clear leaves it
		/// untouched while every field below is reset.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDModelDimension;
		/// <summary>
		/// m_Name starts as an empty string, but Clear and a DBNull Name both set it to null, so
		/// Name and IdentificationName can return null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private bool m_UseSQLList;
		private Guid m_IDModelSQLList;
		private int m_Ordinal;
		private bool m_UseOffline;
		private bool m_FlatEntry;
		private bool m_IsNavigation;
		private bool m_IsRecursive;
		private string m_RecursiveMember;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelDimension
		{
			get { return MEMBER_IDMODELDIMENSION; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_UseSQLList
		{
			get { return MEMBER_USESQLLIST; }
		}

		public static string Property_IDModelSQLList
		{
			get { return MEMBER_IDMODELSQLLIST; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		public static string Property_UseOffline
		{
			get { return MEMBER_USEOFFLINE; }
		}

		public static string Property_FlatEntry
		{
			get { return MEMBER_FLATENTRY; }
		}

		public static string Property_IsNavigation
		{
			get { return MEMBER_ISNAVIGATION; }
		}

		public static string Property_IsRecursive
		{
			get { return MEMBER_ISRECURSIVE; }
		}

		public static string Property_RecursiveMember
		{
			get { return MEMBER_RECURSIVEMEMBER; }
		}

		/// <summary>
		/// A new StringCollection is built on each call, in the same order as the constants with ID
		/// first, so callers may change the result without affecting later calls.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELDIMENSION, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_USESQLLIST, MEMBER_IDMODELSQLLIST, MEMBER_ORDINAL, MEMBER_USEOFFLINE, MEMBER_FLATENTRY, MEMBER_ISNAVIGATION, MEMBER_ISRECURSIVE, MEMBER_RECURSIVEMEMBER};
		}

		protected internal ModelSet(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Unlike ModelRuleParameter and ModelSetStep, this class uses the Name column as its
		/// identification name. OnAccess is called before the read, and the result may be null as
		/// noted at m_Name.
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
		/// After base.Clear, every field except m_ID goes back to its default: Guids to Guid.Empty,
		/// the five flags to false, Ordinal to 0 and both strings to null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelDimension = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_UseSQLList = default(bool);
			m_IDModelSQLList = default(Guid);
			m_Ordinal = default(int);
			m_UseOffline = default(bool);
			m_FlatEntry = default(bool);
			m_IsNavigation = default(bool);
			m_IsRecursive = default(bool);
			m_RecursiveMember = default(string);
		}

		/// <summary>
		/// DBNull maps to null for the string columns, false for the five bool flags and 0 for
		/// Ordinal. The Guid columns go through DWConvertion.ToGuid. A column missing from the row
		/// makes the DataRow indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelDimension = DWConvertion.ToGuid(dr["IDModelDimension"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_UseSQLList = dr["UseSQLList"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseSQLList"]);
			this.m_IDModelSQLList = DWConvertion.ToGuid(dr["IDModelSQLList"]);
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			this.m_UseOffline = dr["UseOffline"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseOffline"]);
			this.m_FlatEntry = dr["FlatEntry"] is DBNull ? false : DWConvertion.ToBoolean(dr["FlatEntry"]);
			this.m_IsNavigation = dr["IsNavigation"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsNavigation"]);
			this.m_IsRecursive = dr["IsRecursive"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsRecursive"]);
			this.m_RecursiveMember = dr["RecursiveMember"] is DBNull ? null : dr["RecursiveMember"].ToString();
		}

		/// <summary>
		/// Each value lands at its column's index in dt, so arr must be sized for dt.Columns. A
		/// null m_Name or m_Description goes into the array as null. If dt lacks one of these
		/// columns, IndexOf returns -1 and the assignment throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELDIMENSION)] = m_IDModelDimension;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_USESQLLIST)] = m_UseSQLList;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELSQLLIST)] = m_IDModelSQLList;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_USEOFFLINE)] = m_UseOffline;
			arr[dt.Columns.IndexOf(MEMBER_FLATENTRY)] = m_FlatEntry;
			arr[dt.Columns.IndexOf(MEMBER_ISNAVIGATION)] = m_IsNavigation;
			arr[dt.Columns.IndexOf(MEMBER_ISRECURSIVE)] = m_IsRecursive;
			arr[dt.Columns.IndexOf(MEMBER_RECURSIVEMEMBER)] = m_RecursiveMember;
		}

		/// <summary>
		/// Only this object is written here, and only when it is valid and either checked out or
		/// new. The ModelSetSteps collection is not touched. The result is false just when that
		/// Update fails; an invalid or unchanged object returns true.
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
		/// The cast assumes m_Parent is a ModelSets. Any other collection type stored there makes
		/// the cast throw InvalidCastException.
		/// </summary>
		public ModelSets Parent
		{
			get
			{
				OnAccess();
				return (ModelSets)(m_Parent);
			}
		}

		/// <summary>
		/// The factory is asked for a new history collection on every read, so callers using it
		/// more than once should keep the result.
		/// </summary>
		public ModelSetHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelSetHistories(this.Root(), this);
			}
		}

		public Guid IDModelDimension
		{
			get
			{
				OnAccess();
				return m_IDModelDimension;
			}
			set
			{
				// Every writable member follows this setter shape. First comes an OnAccess call,
				// made only when the Root allows it. The value is then stored, and SetChanged
				// called, only when CanChange(true) returns true. Otherwise the assignment is
				// dropped without an error from this code.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelDimension = value;
					SetChanged();
				}
			}
		}

		public ModelDimension ModelDimension
		{
			// The getter skips OnAccess and follows m_IDModelDimension as currently held.
			// Guid.Empty gives null. Otherwise a cached object is returned only if it is a
			// ModelDimension; failing that, a parentless ModelDimensions collection with the same
			// read-only flag is loaded and indexed by the ID.
			get
			{
				if (m_IDModelDimension != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelDimension);
					if (ic is ModelDimension)
					{
						return (ModelDimension)ic;
					}
					ModelDimensions parent = this.Root().Factory.CreateModelDimensions(null, this.IsReadOnly);
					// A stored ID of 5d1c0b7e-8a44-4f0e-9b12-6e3a2f90c4d1 gives WC_PREFIX followed
					// by ID='5D1C0B7E-8A44-4F0E-9B12-6E3A2F90C4D1'. The ID is upper-cased in the
					// same way as in the other lookups.
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelDimension.ToString().ToUpper() + @"'");
					return parent[m_IDModelDimension];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A null value clears the link to Guid.Empty. A ModelDimension from another Root
				// throws InconsistentMemberPropertyException carrying both CosID values. That
				// check sits inside the CanChange branch, so a refused change raises nothing, even
				// for a foreign Root.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelDimension = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelDimension = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Any text or null is accepted; nothing here checks uniqueness or length.
		/// </summary>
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

		/// <summary>
		/// UseSQLList and IDModelSQLList are stored independently; setting one never changes the
		/// other.
		/// </summary>
		public bool UseSQLList
		{
			get
			{
				OnAccess();
				return m_UseSQLList;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseSQLList = value;
					SetChanged();
				}
			}
		}

		public Guid IDModelSQLList
		{
			get
			{
				OnAccess();
				return m_IDModelSQLList;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelSQLList = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// This uses the same lookup as ModelDimension, against ModelSQLLists. It returns null for
		/// Guid.Empty whatever UseSQLList holds.
		/// </summary>
		public ModelSQLList ModelSQLList
		{
			get
			{
				if (m_IDModelSQLList != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelSQLList);
					if (ic is ModelSQLList)
					{
						return (ModelSQLList)ic;
					}
					ModelSQLLists parent = this.Root().Factory.CreateModelSQLLists(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelSQLList.ToString().ToUpper() + @"'");
					return parent[m_IDModelSQLList];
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
						this.m_IDModelSQLList = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelSQLList = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The setter puts no range on Ordinal; a DBNull in the database loads as 0.
		/// </summary>
		public int Ordinal
		{
			get
			{
				OnAccess();
				return m_Ordinal;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Ordinal = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// UseOffline, FlatEntry, IsNavigation and IsRecursive all load as false when the column
		/// holds DBNull.
		/// </summary>
		public bool UseOffline
		{
			get
			{
				OnAccess();
				return m_UseOffline;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseOffline = value;
					SetChanged();
				}
			}
		}

		public bool FlatEntry
		{
			get
			{
				OnAccess();
				return m_FlatEntry;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_FlatEntry = value;
					SetChanged();
				}
			}
		}

		public bool IsNavigation
		{
			get
			{
				OnAccess();
				return m_IsNavigation;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsNavigation = value;
					SetChanged();
				}
			}
		}

		public bool IsRecursive
		{
			get
			{
				OnAccess();
				return m_IsRecursive;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsRecursive = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// RecursiveMember is plain text stored apart from IsRecursive. Neither setter checks or
		/// changes the other.
		/// </summary>
		public string RecursiveMember
		{
			get
			{
				OnAccess();
				return m_RecursiveMember;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_RecursiveMember = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while Identification is Guid.Empty. Otherwise each read builds a new
		/// ModelSetSteps collection with this object as parent, filtered on IDModelSet equal to the
		/// upper-cased ID. The second Init argument is false for a new object and true otherwise.
		/// </summary>
		public ModelSetSteps ModelSetSteps
		{
			get
			{
				ModelSetSteps collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelSetSteps(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelSet='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
