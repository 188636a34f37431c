// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>AuthorizationObjectType</c> represents a AuthorizationObjectType.
	/// </summary>
	public partial class AuthorizationObjectType : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first without an
		/// instance, and ObjectType returns the second per instance.
		/// </summary>
		internal const string CLASSNAME = "AuthorizationObjectType";
		internal const string OBJECT_TYPE = "AuthorizationObjectType";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// The member constants are in alphabetical order, and DataMembers keeps that order. Each
		/// one is also the DataRow column name in RefreshMember and the column looked up in
		/// UpdateMember.
		/// </summary>
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ENUM = "Enum";
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_SSOTYPE = "SsoType";
		internal const string MEMBER_TYPE = "Type";

		private string m_Description;
		private int m_Enum;
		private Guid m_ID;
		/// <summary>
		/// m_Name starts as an empty string, but Clear and a DBNull Name cell both set it to null,
		/// so IdentificationName can return either.
		/// </summary>
		private string m_Name = "";
		private Guid m_SsoType;
		private int m_Type;

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Enum
		{
			get { return MEMBER_ENUM; }
		}

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_SsoType
		{
			get { return MEMBER_SSOTYPE; }
		}

		public static string Property_Type
		{
			get { return MEMBER_TYPE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_DESCRIPTION, MEMBER_ENUM, MEMBER_ID, MEMBER_NAME, MEMBER_SSOTYPE, MEMBER_TYPE};
		}

		protected internal AuthorizationObjectType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The Name column serves as the identifying name, and OnAccess runs before it is read.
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
			base.Clear();
			// Every member except m_ID is reset to its type default: text becomes null, the
			// numbers 0 and SsoType Guid.Empty. The identity survives.
			m_Description = default(string);
			m_Enum = default(int);
			m_Name = default(string);
			m_SsoType = default(Guid);
			m_Type = default(int);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// A null cell gives 0 for Enum and Type and null for text, so a stored 0 cannot be
			// told apart from a missing value after a refresh.
			this.m_Enum = dr["Enum"] is DBNull ? 0 : Convert.ToInt32(dr["Enum"]);
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_SsoType = DWConvertion.ToGuid(dr["SsoType"]);
			this.m_Type = dr["Type"] is DBNull ? 0 : Convert.ToInt32(dr["Type"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Slots are found by column name, not position. If a column is missing from dt,
			// IndexOf returns -1 and the write throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ENUM)] = m_Enum;
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SsoType;
			arr[dt.Columns.IndexOf(MEMBER_TYPE)] = m_Type;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only this object is saved; the AuthorizationObjects collection is not touched. An
			// invalid object, or one that is neither checked out nor new, still reports success.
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

		public AuthorizationObjectTypes Parent
		{
			get
			{
				OnAccess();
				return (AuthorizationObjectTypes)(m_Parent);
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

		public int Enum
		{
			get
			{
				OnAccess();
				return m_Enum;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Enum = value;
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

		public Guid SsoType
		{
			get
			{
				OnAccess();
				return m_SsoType;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SsoType = value;
					SetChanged();
				}
			}
		}

		public int Type
		{
			get
			{
				OnAccess();
				return m_Type;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Type = value;
					SetChanged();
				}
			}
		}

		public AuthorizationObjects AuthorizationObjects
		{
			get
			{
				// The getter returns null while the ID is Guid.Empty. Otherwise the factory is
				// asked on each access for a collection with this object as parent. It is filtered
				// to rows whose IDAuthorizationObjectType equals the upper-cased ID, and !IsNew is
				// passed as the second Init argument.
				AuthorizationObjects collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateAuthorizationObjects(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDAuthorizationObjectType='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Gets the Guid from an enum
		/// </summary>
		public static Guid GetEnumID(EAuthorizationObjectType enumKey)
		{
			// The result stays Guid.Empty when no attribute matches. The value is looked up as a
			// public static field under its ToString() name. A value that is not a single named
			// member, such as (EAuthorizationObjectType)999 whose name is "999", finds no field.
			Guid newGuid = Guid.Empty;
			System.Reflection.FieldInfo fi = enumKey.GetType().GetField(enumKey.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
			if (fi != null)
			{
				foreach (object att in fi.GetCustomAttributes(false))
				{
					// The type test is exact, so an attribute derived from
					// EnumMetaIdentificationAttribute is ignored. The first exact match wins, and
					// its ID goes to the Guid constructor.
					if (att.GetType() == typeof(EnumMetaIdentificationAttribute))
					{
						newGuid = new Guid(((EnumMetaIdentificationAttribute)att).ID);
						break;
					}
				}
			}
			return newGuid;
		}
			}
}
