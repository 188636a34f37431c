// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>XMLType</c> represents a XMLType.
	/// </summary>
	public partial class XMLType : DataObjectBase
	{
		internal const string CLASSNAME = "XMLType";
		internal const string OBJECT_TYPE = "XMLType";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_VERSION = "Version";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_XSD = "XSD";
		internal const string MEMBER_DEFAULTXML = "DefaultXML";

		private Guid m_ID;
		/// <summary>
		/// Starts as empty text, but Clear and a DBNull Name column both set it to null, so Name
		/// and IdentificationName can return either.
		/// </summary>
		private string m_Name = "";
		private string m_Version;
		private string m_Description;
		private string m_XSD;
		private string m_DefaultXML;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Version
		{
			get { return MEMBER_VERSION; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_XSD
		{
			get { return MEMBER_XSD; }
		}

		public static string Property_DefaultXML
		{
			get { return MEMBER_DEFAULTXML; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_VERSION, MEMBER_DESCRIPTION, MEMBER_XSD, MEMBER_DEFAULTXML};
		}

		protected internal XMLType(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		/// <summary>
		/// Static, so callers can get the class name without an instance; for this type it equals
		/// the value ObjectType returns.
		/// </summary>
		public static string ObjectName()
		{
			return CLASSNAME;
		}

		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// Every string member goes to null here, including m_Name despite its empty-string initial
		/// value; m_ID is not reset by this method.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
			m_Version = default(string);
			m_Description = default(string);
			m_XSD = default(string);
			m_DefaultXML = default(string);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			// DBNull becomes null and any other value is stored through ToString, so a non-string
			// column arrives as its text form.
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Version = dr["Version"] is DBNull ? null : dr["Version"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_XSD = dr["XSD"] is DBNull ? null : dr["XSD"].ToString();
			this.m_DefaultXML = dr["DefaultXML"] is DBNull ? null : dr["DefaultXML"].ToString();
		}

		/// <summary>
		/// Null strings are written as null into arr. Each slot is found by column name, so the
		/// order of DataMembers plays no part in this method.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_VERSION)] = m_Version;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_XSD)] = m_XSD;
			arr[dt.Columns.IndexOf(MEMBER_DEFAULTXML)] = m_DefaultXML;
		}

		/// <summary>
		/// Returns true without calling Update for an invalid object and for one neither checked
		/// out nor new, so callers see true even when nothing was saved.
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
		/// There is no setter; the value comes from RefreshMember or Identification(Guid). Unlike
		/// the other getters, it does not call OnAccess.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public XMLTypes Parent
		{
			get
			{
				OnAccess();
				return (XMLTypes)(m_Parent);
			}
		}

		public XMLTypeHistories History
		{
			get
			{
				// Nothing is cached on this object: each read asks the factory for a history
				// collection, passing this XMLType as parent.
				return this.Root().Factory.CreateXMLTypeHistories(this.Root(), this);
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
				// OnAccess runs before the change only when the root allows it. The new value is
				// kept, and SetChanged called, only if CanChange(true) passes; otherwise the value
				// is dropped silently.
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

		public string XSD
		{
			get
			{
				OnAccess();
				return m_XSD;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// XSD and DefaultXML are plain strings; this setter neither parses either value
				// nor checks one against the other.
				if ((CanChange(true)))
				{
					this.m_XSD = value;
					SetChanged();
				}
			}
		}

		public string DefaultXML
		{
			get
			{
				OnAccess();
				return m_DefaultXML;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_DefaultXML = value;
					SetChanged();
				}
			}
		}
	}
}
