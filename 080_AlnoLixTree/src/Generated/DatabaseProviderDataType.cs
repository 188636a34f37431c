// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>DatabaseProviderDataType</c> represents a DatabaseProviderDataType.
	/// </summary>
	public partial class DatabaseProviderDataType : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first without an
		/// instance, and ObjectType returns the second per instance.
		/// </summary>
		internal const string CLASSNAME = "DatabaseProviderDataType";
		internal const string OBJECT_TYPE = "DatabaseProviderDataType";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names serve as the DataRow keys in RefreshMember and the lookup names in
		/// UpdateMember. IDDatabaseProvider holds the link to the owning provider.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDDATABASEPROVIDER = "IDDatabaseProvider";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_NATIVETYPENAME = "NativeTypeName";
		internal const string MEMBER_DEFAULTWIDTH = "DefaultWidth";
		internal const string MEMBER_DEFAULTPRECISION = "DefaultPrecision";
		internal const string MEMBER_SQLDEFINITION = "SQLDefinition";

		private Guid m_ID;
		private Guid m_IDDatabaseProvider;
		/// <summary>
		/// m_Name starts as an empty string, but Clear and a DBNull Name cell both set it to null,
		/// so IdentificationName can return either.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_NativeTypeName;
		private int m_DefaultWidth;
		private int m_DefaultPrecision;
		private string m_SQLDefinition;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDDatabaseProvider
		{
			get { return MEMBER_IDDATABASEPROVIDER; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_NativeTypeName
		{
			get { return MEMBER_NATIVETYPENAME; }
		}

		public static string Property_DefaultWidth
		{
			get { return MEMBER_DEFAULTWIDTH; }
		}

		public static string Property_DefaultPrecision
		{
			get { return MEMBER_DEFAULTPRECISION; }
		}

		public static string Property_SQLDefinition
		{
			get { return MEMBER_SQLDEFINITION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDDATABASEPROVIDER, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_NATIVETYPENAME, MEMBER_DEFAULTWIDTH, MEMBER_DEFAULTPRECISION, MEMBER_SQLDEFINITION};
		}

		protected internal DatabaseProviderDataType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// The Name column serves as the identifying name; OnAccess runs before it is read.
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
			// m_ID survives, but the provider link is reset to Guid.Empty, so the DatabaseProvider
			// getter returns null after a Clear.
			m_IDDatabaseProvider = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_NativeTypeName = default(string);
			m_DefaultWidth = default(int);
			m_DefaultPrecision = default(int);
			m_SQLDefinition = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDDatabaseProvider = DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_NativeTypeName = dr["NativeTypeName"] is DBNull ? null : dr["NativeTypeName"].ToString();
			// A null width or precision cell becomes 0, so a missing value and a stored 0 read
			// alike. UpdateMember then writes 0 back to the row.
			this.m_DefaultWidth = dr["DefaultWidth"] is DBNull ? 0 : Convert.ToInt32(dr["DefaultWidth"]);
			this.m_DefaultPrecision = dr["DefaultPrecision"] is DBNull ? 0 : Convert.ToInt32(dr["DefaultPrecision"]);
			this.m_SQLDefinition = dr["SQLDefinition"] is DBNull ? null : dr["SQLDefinition"].ToString();
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Slots are found by column name, not position. If a column is missing from dt,
			// IndexOf returns -1 and the write throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDDATABASEPROVIDER)] = m_IDDatabaseProvider;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_NATIVETYPENAME)] = m_NativeTypeName;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTWIDTH)] = m_DefaultWidth;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTPRECISION)] = m_DefaultPrecision;
			arr[dt.Columns.IndexOf(MEMBER_SQLDEFINITION)] = m_SQLDefinition;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only this object is saved. An invalid object, or one that is neither checked out nor
			// new, is skipped and reports success. False comes back only when
			// Update(throwException) returns false.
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

		public DatabaseProviderDataTypes Parent
		{
			get
			{
				OnAccess();
				return (DatabaseProviderDataTypes)(m_Parent);
			}
		}

		public DatabaseProviderDataTypeHistories History
		{
			get
			{
				// The factory is asked for a history collection on every access, passing the root
				// and this data type.
				return this.Root().Factory.CreateDatabaseProviderDataTypeHistories(this.Root(), this);
			}
		}

		public Guid IDDatabaseProvider
		{
			get
			{
				OnAccess();
				return m_IDDatabaseProvider;
			}
			set
			{
				// This setter stores any Guid as given. Unlike the DatabaseProvider setter, it
				// does not compare roots or check that such a provider exists. The write happens
				// only if CanChange(true) returns true.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDDatabaseProvider = value;
					SetChanged();
				}
			}
		}

		public DatabaseProvider DatabaseProvider
		{
			get
			{
				// Guid.Empty means no provider is linked, so the getter returns null. Otherwise
				// the root cache is tried first. If the cache holds no DatabaseProvider under that
				// ID, a parentless collection is loaded with a filter on that one upper-cased ID,
				// and the provider is taken from it by key.
				if (m_IDDatabaseProvider != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDDatabaseProvider);
					if (ic is DatabaseProvider)
					{
						return (DatabaseProvider)ic;
					}
					DatabaseProviders parent = this.Root().Factory.CreateDatabaseProviders(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDDatabaseProvider.ToString().ToUpper() + @"'");
					return parent[m_IDDatabaseProvider];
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
					// Assigning null unlinks by storing Guid.Empty. A provider from another root
					// is rejected before any field changes, and the exception names both roots'
					// CosID.
					if (value == null)
					{
						this.m_IDDatabaseProvider = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						// The stored value is the provider's own ID. A provider whose ID is still
						// Guid.Empty therefore leaves the link empty, and the getter returns null.
						this.m_IDDatabaseProvider = value.Identification();
					}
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

		public string NativeTypeName
		{
			get
			{
				OnAccess();
				return m_NativeTypeName;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_NativeTypeName = value;
					SetChanged();
				}
			}
		}

		public int DefaultWidth
		{
			get
			{
				OnAccess();
				return m_DefaultWidth;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// Any int is accepted here, including 0 and negative values; no range is
					// enforced before SetChanged.
					this.m_DefaultWidth = value;
					SetChanged();
				}
			}
		}

		public int DefaultPrecision
		{
			get
			{
				OnAccess();
				return m_DefaultPrecision;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DefaultPrecision = value;
					SetChanged();
				}
			}
		}

		public string SQLDefinition
		{
			get
			{
				OnAccess();
				return m_SQLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_SQLDefinition = value;
					SetChanged();
				}
			}
		}
	}
}
