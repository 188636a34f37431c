// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>DatabaseProvider</c> represents a DatabaseProvider.
	/// </summary>
	public partial class DatabaseProvider : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first without an
		/// instance, and ObjectType returns the second per instance.
		/// </summary>
		internal const string CLASSNAME = "DatabaseProvider";
		internal const string OBJECT_TYPE = "DatabaseProvider";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names serve as the DataRow keys in RefreshMember and the lookup names in
		/// UpdateMember. DataMembers returns them in this declaration order.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_USEODBO = "UseODBO";
		internal const string MEMBER_NTAUTHPOSSIBLE = "NTAuthPossible";
		internal const string MEMBER_ISRDBMS = "IsRDBMS";
		internal const string MEMBER_ISOLAP = "IsOLAP";
		internal const string MEMBER_ISSAP = "IsSAP";

		private Guid m_ID;
		/// <summary>
		/// m_Name starts as an empty string, but Clear and a DBNull Name cell both set it to null,
		/// so IdentificationName and Name can return either.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private bool m_UseODBO;
		private bool m_NTAuthPossible;
		private bool m_IsRDBMS;
		private bool m_IsOLAP;
		private bool m_IsSAP;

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

		public static string Property_UseODBO
		{
			get { return MEMBER_USEODBO; }
		}

		public static string Property_NTAuthPossible
		{
			get { return MEMBER_NTAUTHPOSSIBLE; }
		}

		public static string Property_IsRDBMS
		{
			get { return MEMBER_ISRDBMS; }
		}

		public static string Property_IsOLAP
		{
			get { return MEMBER_ISOLAP; }
		}

		public static string Property_IsSAP
		{
			get { return MEMBER_ISSAP; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new StringCollection is built on every call, so changing the returned list does
			// not affect later calls.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_USEODBO, MEMBER_NTAUTHPOSSIBLE, MEMBER_ISRDBMS, MEMBER_ISOLAP, MEMBER_ISSAP};
		}

		protected internal DatabaseProvider(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// OBJECTGROUP_SSO is a compile-time false, so this override returns false.
			return OBJECTGROUP_SSO;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		public override string IdentificationName()
		{
			OnAccess();
			// The Name column serves as the identifying name of a provider.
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
			// Every member except m_ID is reset: the strings to null and all five flags to false,
			// so the identity survives a Clear.
			m_Name = default(string);
			m_Description = default(string);
			m_UseODBO = default(bool);
			m_NTAuthPossible = default(bool);
			m_IsRDBMS = default(bool);
			m_IsOLAP = default(bool);
			m_IsSAP = default(bool);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			// A DBNull flag reads as false, so a missing value and a stored false cannot be told
			// apart after a refresh. UpdateMember then writes false back.
			this.m_UseODBO = dr["UseODBO"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseODBO"]);
			this.m_NTAuthPossible = dr["NTAuthPossible"] is DBNull ? false : DWConvertion.ToBoolean(dr["NTAuthPossible"]);
			this.m_IsRDBMS = dr["IsRDBMS"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsRDBMS"]);
			this.m_IsOLAP = dr["IsOLAP"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsOLAP"]);
			this.m_IsSAP = dr["IsSAP"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsSAP"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Slots are found by column name, not position. If a column is missing from dt,
			// IndexOf returns -1 and the write throws IndexOutOfRangeException.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_USEODBO)] = m_UseODBO;
			arr[dt.Columns.IndexOf(MEMBER_NTAUTHPOSSIBLE)] = m_NTAuthPossible;
			arr[dt.Columns.IndexOf(MEMBER_ISRDBMS)] = m_IsRDBMS;
			arr[dt.Columns.IndexOf(MEMBER_ISOLAP)] = m_IsOLAP;
			arr[dt.Columns.IndexOf(MEMBER_ISSAP)] = m_IsSAP;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only this object is saved; none of the five child collections is touched. An invalid
			// object, or one that is neither checked out nor new, is skipped and still reports
			// success. False comes back only when Update(throwException) returns false.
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

		public DatabaseProviders Parent
		{
			get
			{
				OnAccess();
				// m_Parent is cast directly, so a parent of any other collection type throws
				// InvalidCastException.
				return (DatabaseProviders)(m_Parent);
			}
		}

		public DatabaseProviderHistories History
		{
			get
			{
				// The factory is asked for a history collection on every access, passing the root
				// and this provider.
				return this.Root().Factory.CreateDatabaseProviderHistories(this.Root(), this);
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
				// OnAccess runs before the write only when the root allows it. If CanChange(true)
				// returns false, the flag or text keeps its old value and SetChanged is not
				// raised. Every setter below follows this order.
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

		public bool UseODBO
		{
			get
			{
				OnAccess();
				return m_UseODBO;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseODBO = value;
					SetChanged();
				}
			}
		}

		public bool NTAuthPossible
		{
			get
			{
				OnAccess();
				return m_NTAuthPossible;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_NTAuthPossible = value;
					SetChanged();
				}
			}
		}

		public bool IsRDBMS
		{
			get
			{
				OnAccess();
				return m_IsRDBMS;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsRDBMS = value;
					SetChanged();
				}
			}
		}

		public bool IsOLAP
		{
			get
			{
				OnAccess();
				return m_IsOLAP;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsOLAP = value;
					SetChanged();
				}
			}
		}

		public bool IsSAP
		{
			get
			{
				OnAccess();
				return m_IsSAP;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsSAP = value;
					SetChanged();
				}
			}
		}

		public DatabaseProviderAuthentications DatabaseProviderAuthentications
		{
			get
			{
				// The getter returns null while the ID is Guid.Empty. Otherwise the factory is
				// asked on each access for a collection with this provider as parent, filtered
				// with WC_PREFIX + "IDDatabaseProvider='AB12…'" using the upper-cased ID. !IsNew
				// is passed as the second Init argument.
				DatabaseProviderAuthentications collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateDatabaseProviderAuthentications(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDDatabaseProvider='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public DatabaseProviderDataTypes DatabaseProviderDataTypes
		{
			get
			{
				// The data types, types, model tables and project data sources collections follow
				// the same rule. Each is null for an empty ID and otherwise filtered on the
				// IDDatabaseProvider column.
				DatabaseProviderDataTypes collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateDatabaseProviderDataTypes(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDDatabaseProvider='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public DatabaseProviderTypes DatabaseProviderTypes
		{
			get
			{
				DatabaseProviderTypes collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateDatabaseProviderTypes(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDDatabaseProvider='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ModelTables ModelTables
		{
			get
			{
				ModelTables collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelTables(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDDatabaseProvider='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		public ProjectDataSources ProjectDataSources
		{
			get
			{
				ProjectDataSources collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateProjectDataSources(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDDatabaseProvider='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
