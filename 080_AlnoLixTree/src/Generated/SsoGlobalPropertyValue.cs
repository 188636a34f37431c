// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoGlobalPropertyValue</c> represents a SsoGlobalPropertyValue.
	/// </summary>
	public partial class SsoGlobalPropertyValue : DataObjectBase
	{
		internal const string CLASSNAME = "SsoGlobalPropertyValue";
		internal const string OBJECT_TYPE = "SsoGlobalPropertyValue";
		/// <summary>
		/// IsSsoMember returns this constant, so every instance of this class reports true.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// UpdateMember and DataMembers use these constants, but RefreshMember repeats the column
		/// names as string literals, so renaming a column means changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDSSOPROPERTYDEFINITION = "IDSsoPropertyDefinition";
		internal const string MEMBER_STRINGVALUE = "StringValue";
		internal const string MEMBER_XMLVALUE = "XmlValue";
		internal const string MEMBER_BINARYVALUE = "BinaryValue";

		private Guid m_ID;
		private Guid m_IDSsoPropertyDefinition;
		private string m_StringValue;
		private string m_XmlValue;
		private byte[] m_BinaryValue;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDSsoPropertyDefinition
		{
			get { return MEMBER_IDSSOPROPERTYDEFINITION; }
		}

		public static string Property_StringValue
		{
			get { return MEMBER_STRINGVALUE; }
		}

		public static string Property_XmlValue
		{
			get { return MEMBER_XMLVALUE; }
		}

		public static string Property_BinaryValue
		{
			get { return MEMBER_BINARYVALUE; }
		}

		/// <summary>
		/// A new collection is built on every call, listing the five column names in field order.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDSSOPROPERTYDEFINITION, MEMBER_STRINGVALUE, MEMBER_XMLVALUE, MEMBER_BINARYVALUE};
		}

		protected internal SsoGlobalPropertyValue(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Unlike the ID property, this calls OnAccess before reading m_ID. It returns the Guid as
		/// text, so the display name of a value is its id string and not a name.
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
		/// m_ID is deliberately left out, so the object keeps its identity while every other member
		/// goes back to Guid.Empty or null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDSsoPropertyDefinition = default(Guid);
			m_StringValue = default(string);
			m_XmlValue = default(string);
			m_BinaryValue = default(byte[]);
		}

		/// <summary>
		/// DBNull in the string and binary columns becomes null. BinaryValue is cast directly, so a
		/// column holding anything other than a byte array throws InvalidCastException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
			this.m_StringValue = dr["StringValue"] is DBNull ? null : dr["StringValue"].ToString();
			this.m_XmlValue = dr["XmlValue"] is DBNull ? null : dr["XmlValue"].ToString();
			this.m_BinaryValue = dr["BinaryValue"] is DBNull ? null : (byte[])dr["BinaryValue"];
		}

		/// <summary>
		/// Precondition: dt must contain all five columns. IndexOf returns -1 for a missing column,
		/// and the write to arr[-1] then throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITION)] = m_IDSsoPropertyDefinition;
			arr[dt.Columns.IndexOf(MEMBER_STRINGVALUE)] = m_StringValue;
			arr[dt.Columns.IndexOf(MEMBER_XMLVALUE)] = m_XmlValue;
			arr[dt.Columns.IndexOf(MEMBER_BINARYVALUE)] = m_BinaryValue;
		}

		/// <summary>
		/// Only this object is saved here. The method returns true without saving when the object
		/// is not valid, or is neither checked out nor new. It returns false only when
		/// Update(throwException) reports failure.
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

		/// <summary>
		/// Reads the stored id directly, with no OnAccess call, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public SsoGlobalPropertyValues Parent
		{
			get
			{
				OnAccess();
				return (SsoGlobalPropertyValues)(m_Parent);
			}
		}

		/// <summary>
		/// Each read calls the factory again for a history collection tied to this object and its
		/// Root.
		/// </summary>
		public SsoGlobalPropertyValueHistories History
		{
			get
			{
				return this.Root().Factory.CreateSsoGlobalPropertyValueHistories(this.Root(), this);
			}
		}

		public Guid IDSsoPropertyDefinition
		{
			get
			{
				OnAccess();
				return m_IDSsoPropertyDefinition;
			}
			// OnAccess runs first only when Root().AllowSetterToRefreshMember is set. When
			// CanChange(true) is false, the new value is dropped without an error and SetChanged
			// is not called.
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDSsoPropertyDefinition = value;
					SetChanged();
				}
			}
		}

		public SsoPropertyDefinition SsoPropertyDefinition
		{
			get
			{
				// Guid.Empty means there is no link and gives null without any lookup.
				if (m_IDSsoPropertyDefinition != System.Guid.Empty)
				{
					// The Root's cache is tried first. Anything cached under this id that is not
					// an SsoPropertyDefinition falls through to the database load below.
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDSsoPropertyDefinition);
					if (ic is SsoPropertyDefinition)
					{
						return (SsoPropertyDefinition)ic;
					}
					SsoPropertyDefinitions parent = this.Root().Factory.CreateSsoPropertyDefinitions(null, this.IsReadOnly);
					// Guid.ToString produces lower-case hex, and ToUpper turns it to upper case
					// before it is quoted after WC_PREFIX. The new collection has no parent and
					// copies this object's read-only flag.
					parent.Init(WC_PREFIX + @"ID='" + m_IDSsoPropertyDefinition.ToString().ToUpper() + @"'");
					// The freshly loaded collection is indexed by the same id; whether a miss
					// gives null or throws is up to that collection's indexer.
					return parent[m_IDSsoPropertyDefinition];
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
					// Assigning null clears the link to Guid.Empty.
					if (value == null)
					{
						this.m_IDSsoPropertyDefinition = System.Guid.Empty;
					}
					else
					{
						// A definition from another Root is refused with an exception that carries
						// both CosIDs, and the stored id stays unchanged.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDSsoPropertyDefinition = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public string StringValue
		{
			get
			{
				OnAccess();
				return m_StringValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_StringValue = value;
					SetChanged();
				}
			}
		}

		public string XmlValue
		{
			get
			{
				OnAccess();
				return m_XmlValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XmlValue = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// The getter hands out the stored array and the setter keeps the caller's array. Changing
		/// its bytes afterwards therefore alters this object without SetChanged being called.
		/// </summary>
		public byte[] BinaryValue
		{
			get
			{
				OnAccess();
				return m_BinaryValue;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_BinaryValue = value;
					SetChanged();
				}
			}
		}
	}
}
