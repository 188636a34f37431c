// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoProviderEntry</c> represents a SsoProviderEntry.
	/// </summary>
	public partial class SsoProviderEntry : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first and
		/// ObjectType the second.
		/// </summary>
		internal const string CLASSNAME = "SsoProviderEntry";
		internal const string OBJECT_TYPE = "SsoProviderEntry";
		/// <summary>
		/// True makes IsSsoMember report this type as an SSO member.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;

		/// <summary>
		/// These names are the column names used by UpdateMember and DataMembers and returned by
		/// the Property_ getters; RefreshMember repeats them as literal strings, so a renamed
		/// column must be changed in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_SSOTYPE = "SSOType";
		internal const string MEMBER_PATH = "Path";
		internal const string MEMBER_VERSION = "Version";
		internal const string MEMBER_ASSEMBLY = "Assembly";
		internal const string MEMBER_PARAMETER = "Parameter";
		internal const string MEMBER_INFORMATION = "Information";
		internal const string MEMBER_IDVERSION = "IDVersion";

		/// <summary>
		/// m_ID is the identity: both Identification overloads read or write it, and Clear leaves
		/// it untouched.
		/// </summary>
		private Guid m_ID;
		private Guid m_SSOType;
		private string m_Path;
		private string m_Version;
		/// <summary>
		/// Assembly and Information hold raw bytes; RefreshMember casts the column value straight
		/// to byte[], which throws InvalidCastException if the column holds another type.
		/// </summary>
		private byte[] m_Assembly;
		private string m_Parameter;
		private byte[] m_Information;
		private Guid m_IDVersion;

		/// <summary>
		/// Returns the column name, so callers can name the member without a string literal.
		/// </summary>
		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_SSOType
		{
			get { return MEMBER_SSOTYPE; }
		}

		public static string Property_Path
		{
			get { return MEMBER_PATH; }
		}

		public static string Property_Version
		{
			get { return MEMBER_VERSION; }
		}

		public static string Property_Assembly
		{
			get { return MEMBER_ASSEMBLY; }
		}

		public static string Property_Parameter
		{
			get { return MEMBER_PARAMETER; }
		}

		public static string Property_Information
		{
			get { return MEMBER_INFORMATION; }
		}

		public static string Property_IDVersion
		{
			get { return MEMBER_IDVERSION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new collection is built on each call, in the same order as the MEMBER_ constants.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_SSOTYPE, MEMBER_PATH, MEMBER_VERSION, MEMBER_ASSEMBLY, MEMBER_PARAMETER, MEMBER_INFORMATION, MEMBER_IDVERSION};
		}

		protected internal SsoProviderEntry(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The name shown for an entry is its ID as text, the 36-character hyphenated Guid form,
		/// not a name field; OnAccess runs before it is read.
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
		/// After base.Clear, every data field except m_ID is reset, so the object keeps its
		/// identity; Path, Version, Parameter and both byte arrays become null and the Guids
		/// Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_SSOType = default(Guid);
			m_Path = default(string);
			m_Version = default(string);
			m_Assembly = default(byte[]);
			m_Parameter = default(string);
			m_Information = default(byte[]);
			m_IDVersion = default(Guid);
		}

		/// <summary>
		/// Reads one row: DBNull text and binary columns become null, and the three Guid columns go
		/// through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_SSOType = DWConvertion.ToGuid(dr["SSOType"]);
			this.m_Path = dr["Path"] is DBNull ? null : dr["Path"].ToString();
			this.m_Version = dr["Version"] is DBNull ? null : dr["Version"].ToString();
			this.m_Assembly = dr["Assembly"] is DBNull ? null : (byte[])dr["Assembly"];
			this.m_Parameter = dr["Parameter"] is DBNull ? null : dr["Parameter"].ToString();
			this.m_Information = dr["Information"] is DBNull ? null : (byte[])dr["Information"];
			this.m_IDVersion = DWConvertion.ToGuid(dr["IDVersion"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value lands at the index of its column in dt; a missing column makes IndexOf
			// return -1, and the assignment then throws IndexOutOfRangeException. Null fields are
			// stored as null.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SSOType;
			arr[dt.Columns.IndexOf(MEMBER_PATH)] = m_Path;
			arr[dt.Columns.IndexOf(MEMBER_VERSION)] = m_Version;
			arr[dt.Columns.IndexOf(MEMBER_ASSEMBLY)] = m_Assembly;
			arr[dt.Columns.IndexOf(MEMBER_PARAMETER)] = m_Parameter;
			arr[dt.Columns.IndexOf(MEMBER_INFORMATION)] = m_Information;
			arr[dt.Columns.IndexOf(MEMBER_IDVERSION)] = m_IDVersion;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Returns false only when Update(throwException) returns false; an invalid object, or
			// one neither checked out nor new, gives true without calling Update.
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
		/// Unlike the other getters, ID returns m_ID without calling OnAccess.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public SsoProviderEntrys Parent
		{
			get
			{
				OnAccess();
				// The explicit cast throws InvalidCastException if m_Parent is not a
				// SsoProviderEntrys.
				return (SsoProviderEntrys)(m_Parent);
			}
		}

		public SsoProviderEntryHistories History
		{
			get
			{
				// Each read asks the factory for a history collection again, passing this entry as
				// its parent.
				return this.Root().Factory.CreateSsoProviderEntryHistories(this.Root(), this);
			}
		}

		public Guid SSOType
		{
			get
			{
				OnAccess();
				return m_SSOType;
			}
			set
			{
				// OnAccess runs before the write only when the root's AllowSetterToRefreshMember
				// is set.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// If CanChange(true) returns false, the value is dropped and SetChanged is not
				// called.
				if ((CanChange(true)))
				{
					this.m_SSOType = value;
					SetChanged();
				}
			}
		}

		public string Path
		{
			get
			{
				OnAccess();
				return m_Path;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Path = value;
					SetChanged();
				}
			}
		}

		public string Version
		{
			get
			{
				OnAccess();
				return m_Version;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Version = value;
					SetChanged();
				}
			}
		}

		public byte[] Assembly
		{
			get
			{
				OnAccess();
				return m_Assembly;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Assembly = value;
					SetChanged();
				}
			}
		}

		public string Parameter
		{
			get
			{
				OnAccess();
				return m_Parameter;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Parameter = value;
					SetChanged();
				}
			}
		}

		public byte[] Information
		{
			get
			{
				OnAccess();
				return m_Information;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Information = value;
					SetChanged();
				}
			}
		}

		public Guid IDVersion
		{
			get
			{
				OnAccess();
				return m_IDVersion;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDVersion = value;
					SetChanged();
				}
			}
		}
	}
}
