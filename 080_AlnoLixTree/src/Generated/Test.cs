// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>Test</c> represents a Test.
	/// </summary>
	public partial class Test : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns CLASSNAME and
		/// ObjectType returns OBJECT_TYPE.
		/// </summary>
		internal const string CLASSNAME = "Test";
		internal const string OBJECT_TYPE = "Test";
		/// <summary>
		/// False here makes IsSsoMember report this type outside the SSO group, unlike the Sso
		/// classes.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// UpdateMember and DataMembers use these names as column names; RefreshMember repeats them
		/// as literals, so a column rename must touch both.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_INT1 = "Int1";
		internal const string MEMBER_FLOAT1 = "Float1";
		internal const string MEMBER_BIT1 = "Bit1";
		internal const string MEMBER_TEXT1 = "Text1";
		internal const string MEMBER_TEXT2 = "Text2";
		internal const string MEMBER_BINARY1 = "Binary1";
		internal const string MEMBER_BINARY2 = "Binary2";
		internal const string MEMBER_DATE1 = "Date1";
		internal const string MEMBER_GUID1 = "Guid1";
		internal const string MEMBER_GUID2 = "Guid2";
		internal const string MEMBER_STRING1 = "String1";
		internal const string MEMBER_STRING2 = "String2";

		/// <summary>
		/// m_ID is kept by Clear; every other field is reset there.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// Starts as "" for a new object, but becomes null after Clear or when RefreshMember reads
		/// a DBNull Name.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private int m_Int1;
		private double m_Float1;
		private bool m_Bit1;
		private string m_Text1;
		private string m_Text2;
		private byte[] m_Binary1;
		private byte[] m_Binary2;
		/// <summary>
		/// A DBNull Date1 reads as DateTime.MinValue, and UpdateMember writes that value back
		/// rather than DBNull.
		/// </summary>
		private DateTime m_Date1;
		private Guid m_Guid1;
		private Guid m_Guid2;
		private string m_String1;
		private string m_String2;

		/// <summary>
		/// Returns the column name; for example Property_Date1 gives "Date1".
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Int1
		{
			get { return MEMBER_INT1; }
		}

		public static string Property_Float1
		{
			get { return MEMBER_FLOAT1; }
		}

		public static string Property_Bit1
		{
			get { return MEMBER_BIT1; }
		}

		public static string Property_Text1
		{
			get { return MEMBER_TEXT1; }
		}

		public static string Property_Text2
		{
			get { return MEMBER_TEXT2; }
		}

		public static string Property_Binary1
		{
			get { return MEMBER_BINARY1; }
		}

		public static string Property_Binary2
		{
			get { return MEMBER_BINARY2; }
		}

		public static string Property_Date1
		{
			get { return MEMBER_DATE1; }
		}

		public static string Property_Guid1
		{
			get { return MEMBER_GUID1; }
		}

		public static string Property_Guid2
		{
			get { return MEMBER_GUID2; }
		}

		public static string Property_String1
		{
			get { return MEMBER_STRING1; }
		}

		public static string Property_String2
		{
			get { return MEMBER_STRING2; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Returns a fresh collection of the fifteen member names on each call, in declaration
			// order.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_INT1, MEMBER_FLOAT1, MEMBER_BIT1, MEMBER_TEXT1, MEMBER_TEXT2, MEMBER_BINARY1, MEMBER_BINARY2, MEMBER_DATE1, MEMBER_GUID1, MEMBER_GUID2, MEMBER_STRING1, MEMBER_STRING2};
		}

		protected internal Test(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Uses m_Name after OnAccess, so the result may be null or "" as described for m_Name.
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
		/// base.Clear runs first, then the defaults: null for strings and byte arrays, 0, 0.0,
		/// false, DateTime.MinValue and Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
			m_Description = default(string);
			m_Int1 = default(int);
			m_Float1 = default(double);
			m_Bit1 = default(bool);
			m_Text1 = default(string);
			m_Text2 = default(string);
			m_Binary1 = default(byte[]);
			m_Binary2 = default(byte[]);
			m_Date1 = default(DateTime);
			m_Guid1 = default(Guid);
			m_Guid2 = default(Guid);
			m_String1 = default(string);
			m_String2 = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			// ID, Guid1 and Guid2 go through DWConvertion.ToGuid without a DBNull test here; every
			// other column is tested for DBNull first.
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// Convert.ToInt32 throws OverflowException beyond the int range and rounds fractions
			// to even, e.g. 3.5 becomes 4 and 2.5 becomes 2.
			this.m_Int1 = dr["Int1"] is DBNull ? 0 : Convert.ToInt32(dr["Int1"]);
			this.m_Float1 = dr["Float1"] is DBNull ? 0.0 : Convert.ToDouble(dr["Float1"]);
			this.m_Bit1 = dr["Bit1"] is DBNull ? false : DWConvertion.ToBoolean(dr["Bit1"]);
			this.m_Text1 = dr["Text1"] is DBNull ? null : dr["Text1"].ToString();
			this.m_Text2 = dr["Text2"] is DBNull ? null : dr["Text2"].ToString();
			// The value is cast straight to byte[], so a non-binary column throws
			// InvalidCastException.
			this.m_Binary1 = dr["Binary1"] is DBNull ? null : (byte[])dr["Binary1"];
			this.m_Binary2 = dr["Binary2"] is DBNull ? null : (byte[])dr["Binary2"];
			// Convert.ToDateTime parses a string column using the current culture; DBNull becomes
			// DateTime.MinValue, the same value Clear sets.
			this.m_Date1 = dr["Date1"] is DBNull ? DateTime.MinValue : Convert.ToDateTime(dr["Date1"]);
			this.m_Guid1 = DWConvertion.ToGuid(dr["Guid1"]);
			this.m_Guid2 = DWConvertion.ToGuid(dr["Guid2"]);
			this.m_String1 = dr["String1"] is DBNull ? null : dr["String1"].ToString();
			this.m_String2 = dr["String2"] is DBNull ? null : dr["String2"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each field goes to the index of its column name in dt, so column order in dt is
			// free, but a missing column gives IndexOf -1 and the assignment throws
			// IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_INT1)] = m_Int1;
			arr[dt.Columns.IndexOf(MEMBER_FLOAT1)] = m_Float1;
			arr[dt.Columns.IndexOf(MEMBER_BIT1)] = m_Bit1;
			arr[dt.Columns.IndexOf(MEMBER_TEXT1)] = m_Text1;
			arr[dt.Columns.IndexOf(MEMBER_TEXT2)] = m_Text2;
			arr[dt.Columns.IndexOf(MEMBER_BINARY1)] = m_Binary1;
			arr[dt.Columns.IndexOf(MEMBER_BINARY2)] = m_Binary2;
			arr[dt.Columns.IndexOf(MEMBER_DATE1)] = m_Date1;
			arr[dt.Columns.IndexOf(MEMBER_GUID1)] = m_Guid1;
			arr[dt.Columns.IndexOf(MEMBER_GUID2)] = m_Guid2;
			arr[dt.Columns.IndexOf(MEMBER_STRING1)] = m_String1;
			arr[dt.Columns.IndexOf(MEMBER_STRING2)] = m_String2;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only a valid object that is checked out or new calls Update; any other case returns
			// true with nothing saved.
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
				// No OnAccess call here, unlike the other getters.
				return m_ID;
			}
		}

		public Tests Parent
		{
			get
			{
				OnAccess();
				// Throws InvalidCastException when m_Parent is not a Tests.
				return (Tests)(m_Parent);
			}
		}

		public TestHistories History
		{
			get
			{
				// Asks the factory for a collection on every read, with this object as its parent;
				// two reads give two objects unless the factory returns the same one.
				return this.Root().Factory.CreateTestHistories(this.Root(), this);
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
				// AllowSetterToRefreshMember on the root decides whether OnAccess runs before the
				// write.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A false CanChange(true) drops the value without SetChanged.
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
		/// Any int is stored; a DBNull column reads as 0.
		/// </summary>
		public int Int1
		{
			get
			{
				OnAccess();
				return m_Int1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Int1 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// A double keeps NaN and infinities as given; the setter checks nothing.
		/// </summary>
		public double Float1
		{
			get
			{
				OnAccess();
				return m_Float1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Float1 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// A DBNull column reads false; otherwise DWConvertion.ToBoolean converts it.
		/// </summary>
		public bool Bit1
		{
			get
			{
				OnAccess();
				return m_Bit1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Bit1 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Text1 and Text2 follow the same null rules as String1 and String2: DBNull and Clear both
		/// give null.
		/// </summary>
		public string Text1
		{
			get
			{
				OnAccess();
				return m_Text1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Text1 = value;
					SetChanged();
				}
			}
		}

		public string Text2
		{
			get
			{
				OnAccess();
				return m_Text2;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Text2 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The getter returns the stored array itself, so a caller who edits its bytes changes the
		/// field without SetChanged.
		/// </summary>
		public byte[] Binary1
		{
			get
			{
				OnAccess();
				return m_Binary1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Binary1 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The setter keeps the reference it is given, so later edits to that array also show up
		/// here.
		/// </summary>
		public byte[] Binary2
		{
			get
			{
				OnAccess();
				return m_Binary2;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Binary2 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// DateTime.MinValue here can mean either a DBNull column or a cleared object.
		/// </summary>
		public DateTime Date1
		{
			get
			{
				OnAccess();
				return m_Date1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Date1 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Setting Guid1 or Guid2 does not touch m_ID, which only Identification(Guid) and
		/// RefreshMember set.
		/// </summary>
		public Guid Guid1
		{
			get
			{
				OnAccess();
				return m_Guid1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Guid1 = value;
					SetChanged();
				}
			}
		}

		public Guid Guid2
		{
			get
			{
				OnAccess();
				return m_Guid2;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Guid2 = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// null after DBNull or Clear; the setter stores any string, including null.
		/// </summary>
		public string String1
		{
			get
			{
				OnAccess();
				return m_String1;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_String1 = value;
					SetChanged();
				}
			}
		}

		public string String2
		{
			get
			{
				OnAccess();
				return m_String2;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_String2 = value;
					SetChanged();
				}
			}
		}
	}
}
