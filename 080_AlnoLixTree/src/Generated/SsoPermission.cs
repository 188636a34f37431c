// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>SsoPermission</c> represents a SsoPermission.
	/// </summary>
	public partial class SsoPermission : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text; ObjectName returns the first and
		/// ObjectType the second.
		/// </summary>
		internal const string CLASSNAME = "SsoPermission";
		internal const string OBJECT_TYPE = "SsoPermission";
		/// <summary>
		/// IsSsoMember returns this, so permissions count as Sso members.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = true;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_XMLDEFINITION = "XMLDefinition";
		internal const string MEMBER_IDXMLDEFINITION = "IDXMLDefinition";

		private Guid m_ID;
		/// <summary>
		/// A new permission starts with an empty Name, but Clear and a row holding DBNull both
		/// leave it null, so callers must handle both.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private string m_XMLDefinition;
		private Guid m_IDXMLDefinition;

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

		public static string Property_XMLDefinition
		{
			get { return MEMBER_XMLDEFINITION; }
		}

		public static string Property_IDXMLDefinition
		{
			get { return MEMBER_IDXMLDEFINITION; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Five columns in declaration order; UpdateMember must find each of them in the target
			// table, since a missing column gives IndexOf -1 and the array write throws.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_XMLDEFINITION, MEMBER_IDXMLDEFINITION};
		}

		protected internal SsoPermission(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			// Here the identification name is the stored Name, which may be null or empty as
			// described above.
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
			// Every data field is reset except m_ID, so the object keeps its key after clearing.
			m_Name = default(string);
			m_Description = default(string);
			m_XMLDefinition = default(string);
			m_IDXMLDefinition = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			// DBNull in a text column becomes null rather than an empty string; other values are
			// taken through ToString.
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_XMLDefinition = dr["XMLDefinition"] is DBNull ? null : dr["XMLDefinition"].ToString();
			this.m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_XMLDEFINITION)] = m_XMLDefinition;
			arr[dt.Columns.IndexOf(MEMBER_IDXMLDEFINITION)] = m_IDXMLDefinition;
		}

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Nothing is saved unless the object is valid and either checked out or new; false
			// only comes from a failed Update.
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
			// Reads m_ID directly, without the OnAccess call the other getters make first.
			get
			{
				return m_ID;
			}
		}

		public SsoPermissions Parent
		{
			get
			{
				OnAccess();
				return (SsoPermissions)(m_Parent);
			}
		}

		public SsoPermissionHistories History
		{
			get
			{
				// The history collection comes from the Root's factory on each read, with this
				// permission as its owner.
				return this.Root().Factory.CreateSsoPermissionHistories(this.Root(), this);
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
				// OnAccess runs first only if the Root allows setters to refresh; the write and
				// SetChanged happen only when CanChange(true) holds, otherwise the value is
				// dropped here without error.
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
		/// XMLDefinition and IDXMLDefinition are separate columns; setting one leaves the other
		/// untouched, so keeping them consistent is up to the caller.
		/// </summary>
		public string XMLDefinition
		{
			get
			{
				OnAccess();
				return m_XMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_XMLDefinition = value;
					SetChanged();
				}
			}
		}

		public Guid IDXMLDefinition
		{
			get
			{
				OnAccess();
				return m_IDXMLDefinition;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDXMLDefinition = value;
					SetChanged();
				}
			}
		}
	}
}
