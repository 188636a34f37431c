// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelField</c> represents a ModelField.
	/// </summary>
	public partial class ModelField : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text: ObjectName returns the first statically
		/// and ObjectType returns the second per instance.
		/// </summary>
		internal const string CLASSNAME = "ModelField";
		internal const string OBJECT_TYPE = "ModelField";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// DataMembers lists these column names and UpdateMember looks them up, while RefreshMember
		/// repeats them as literals, so all three must change together.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDTABLE = "IDTable";
		internal const string MEMBER_IDDATATYPE = "IDDataType";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ALLOWNULL = "AllowNull";
		internal const string MEMBER_MANDATORY = "Mandatory";
		internal const string MEMBER_DEFAULTVALUE = "DefaultValue";
		internal const string MEMBER_WIDTH = "Width";
		internal const string MEMBER_PRECISION = "Precision";

		private Guid m_ID;
		private Guid m_IDTable;
		private Guid m_IDDataType;
		/// <summary>
		/// The name is empty at construction but becomes null after Clear or after a refresh from a
		/// DBNull Name column.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		/// <summary>
		/// The bool and int fields cannot hold null, and a DBNull column is read as false or 0.
		/// After a refresh, a stored null therefore looks the same as a stored false or 0.
		/// </summary>
		private bool m_AllowNull;
		private bool m_Mandatory;
		private string m_DefaultValue;
		private int m_Width;
		private int m_Precision;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDTable
		{
			get { return MEMBER_IDTABLE; }
		}

		public static string Property_IDDataType
		{
			get { return MEMBER_IDDATATYPE; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_AllowNull
		{
			get { return MEMBER_ALLOWNULL; }
		}

		public static string Property_Mandatory
		{
			get { return MEMBER_MANDATORY; }
		}

		public static string Property_DefaultValue
		{
			get { return MEMBER_DEFAULTVALUE; }
		}

		public static string Property_Width
		{
			get { return MEMBER_WIDTH; }
		}

		public static string Property_Precision
		{
			get { return MEMBER_PRECISION; }
		}

		/// <summary>
		/// A new collection of all ten column names is returned in field order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDTABLE, MEMBER_IDDATATYPE, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ALLOWNULL, MEMBER_MANDATORY, MEMBER_DEFAULTVALUE, MEMBER_WIDTH, MEMBER_PRECISION};
		}

		protected internal ModelField(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		/// <summary>
		/// After the base Clear, everything except m_ID is reset: Guid.Empty for the two link
		/// Guids, null for the strings, false for the flags, and 0 for Width and Precision.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDTable = default(Guid);
			m_IDDataType = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_AllowNull = default(bool);
			m_Mandatory = default(bool);
			m_DefaultValue = default(string);
			m_Width = default(int);
			m_Precision = default(int);
		}

		/// <summary>
		/// Each nullable column is checked for DBNull before conversion, so a DBNull Width gives 0
		/// while a stored 12 gives 12.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDTable = DWConvertion.ToGuid(dr["IDTable"]);
			this.m_IDDataType = DWConvertion.ToGuid(dr["IDDataType"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_AllowNull = dr["AllowNull"] is DBNull ? false : DWConvertion.ToBoolean(dr["AllowNull"]);
			this.m_Mandatory = dr["Mandatory"] is DBNull ? false : DWConvertion.ToBoolean(dr["Mandatory"]);
			this.m_DefaultValue = dr["DefaultValue"] is DBNull ? null : dr["DefaultValue"].ToString();
			// Convert.ToInt32 accepts any IConvertible column value. A string "12" is parsed to
			// 12, and a decimal 12.5 is rounded to even, which also gives 12.
			this.m_Width = dr["Width"] is DBNull ? 0 : Convert.ToInt32(dr["Width"]);
			this.m_Precision = dr["Precision"] is DBNull ? 0 : Convert.ToInt32(dr["Precision"]);
		}

		/// <summary>
		/// dt must contain all ten columns. IndexOf yields -1 for a missing one, and the assignment
		/// then throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDTABLE)] = m_IDTable;
			arr[dt.Columns.IndexOf(MEMBER_IDDATATYPE)] = m_IDDataType;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ALLOWNULL)] = m_AllowNull;
			arr[dt.Columns.IndexOf(MEMBER_MANDATORY)] = m_Mandatory;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTVALUE)] = m_DefaultValue;
			arr[dt.Columns.IndexOf(MEMBER_WIDTH)] = m_Width;
			arr[dt.Columns.IndexOf(MEMBER_PRECISION)] = m_Precision;
		}

		/// <summary>
		/// Update is called only for a valid object that is checked out or new. False is returned
		/// only when Update returns false; an invalid or untouched object returns true.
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
		/// m_Parent is cast after OnAccess; null stays null, and a parent of another type throws
		/// InvalidCastException.
		/// </summary>
		public ModelFields Parent
		{
			get
			{
				OnAccess();
				return (ModelFields)(m_Parent);
			}
		}

		/// <summary>
		/// IDTable and IDDataType are exposed only as raw Guids, and no property here resolves them
		/// to objects. The setter stores any value without a root or existence check.
		/// </summary>
		public Guid IDTable
		{
			get
			{
				OnAccess();
				return m_IDTable;
			}
			// OnAccess runs only when the root's AllowSetterToRefreshMember is set. The value is
			// stored and SetChanged called only when CanChange(true) is true.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDTable = value;
					SetChanged();
				}
			}
		}

		public Guid IDDataType
		{
			get
			{
				OnAccess();
				return m_IDDataType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDataType = value;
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

		/// <summary>
		/// AllowNull and Mandatory are stored independently, and nothing in this class keeps them
		/// consistent with each other.
		/// </summary>
		public bool AllowNull
		{
			get
			{
				OnAccess();
				return m_AllowNull;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_AllowNull = value;
					SetChanged();
				}
			}
		}

		public bool Mandatory
		{
			get
			{
				OnAccess();
				return m_Mandatory;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Mandatory = value;
					SetChanged();
				}
			}
		}

		public string DefaultValue
		{
			get
			{
				OnAccess();
				return m_DefaultValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DefaultValue = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Any int is accepted, including negative values; this class enforces no range for Width
		/// or Precision.
		/// </summary>
		public int Width
		{
			get
			{
				OnAccess();
				return m_Width;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Width = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// UpdateMember writes the int itself, so an unset Precision reaches the table as 0 rather
		/// than DBNull.
		/// </summary>
		public int Precision
		{
			get
			{
				OnAccess();
				return m_Precision;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Precision = value;
					SetChanged();
				}
			}
		}
	}
}
