// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ProjectSharedStringValue</c> represents a ProjectSharedStringValue.
	/// </summary>
	public partial class ProjectSharedStringValue : DataObjectBase
	{
		/// <summary>
		/// Both constants hold the same text; ObjectName returns CLASSNAME and ObjectType returns
		/// OBJECT_TYPE.
		/// </summary>
		internal const string CLASSNAME = "ProjectSharedStringValue";
		internal const string OBJECT_TYPE = "ProjectSharedStringValue";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Four column names; DataMembers returns them in this order and UpdateMember looks up each
		/// one's position in the target table.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTSHAREDSTRING = "IDProjectSharedString";
		internal const string MEMBER_IDPROJECTLANGUAGE = "IDProjectLanguage";
		internal const string MEMBER_CONTENT = "Content";

		private Guid m_ID;
		private Guid m_IDProjectSharedString;
		private Guid m_IDProjectLanguage;
		private string m_Content;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectSharedString
		{
			get { return MEMBER_IDPROJECTSHAREDSTRING; }
		}

		public static string Property_IDProjectLanguage
		{
			get { return MEMBER_IDPROJECTLANGUAGE; }
		}

		public static string Property_Content
		{
			get { return MEMBER_CONTENT; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTSHAREDSTRING, MEMBER_IDPROJECTLANGUAGE, MEMBER_CONTENT};
		}

		protected internal ProjectSharedStringValue(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// There is no Name column, so the display name is the ID in Guid.ToString form, lowercase
		/// with hyphens; OnAccess still runs first.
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
		/// Resets the three data fields after base.Clear but keeps m_ID, so the object still
		/// answers to the same identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectSharedString = default(Guid);
			m_IDProjectLanguage = default(Guid);
			m_Content = default(string);
		}

		/// <summary>
		/// Guid columns go through DWConvertion.ToGuid; a DBNull Content becomes null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
			this.m_IDProjectLanguage = DWConvertion.ToGuid(dr["IDProjectLanguage"]);
			this.m_Content = dr["Content"] is DBNull ? null : dr["Content"].ToString();
		}

		/// <summary>
		/// Fills the row array by column position; a column missing from dt gives IndexOf -1 and
		/// the write throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRING)] = m_IDProjectSharedString;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTLANGUAGE)] = m_IDProjectLanguage;
			arr[dt.Columns.IndexOf(MEMBER_CONTENT)] = m_Content;
		}

		/// <summary>
		/// Only this object is written: Update runs when IsValid holds and the object is checked
		/// out or new, and the result is false only if that Update fails.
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
		/// Reads m_ID without OnAccess, unlike the data getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ProjectSharedStringValues Parent
		{
			get
			{
				OnAccess();
				return (ProjectSharedStringValues)(m_Parent);
			}
		}

		/// <summary>
		/// Every read goes back to the factory for the history collection of this object.
		/// </summary>
		public ProjectSharedStringValueHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectSharedStringValueHistories(this.Root(), this);
			}
		}

		public Guid IDProjectSharedString
		{
			get
			{
				OnAccess();
				return m_IDProjectSharedString;
			}
			set
			{
				// OnAccess runs before the write only when the root allows setters to refresh
				// members.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A false CanChange drops the value silently; SetChanged marks the object only
				// when the value was stored.
				if ((CanChange(true)))
				{
					this.m_IDProjectSharedString = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Looks up the shared string by m_IDProjectSharedString: Guid.Empty gives null, a cached
		/// ProjectSharedString is returned directly, and any other case initialises a parentless
		/// ProjectSharedStrings collection filtered by ID='&lt;upper-case Guid&gt;' and indexes it
		/// by the Guid.
		/// </summary>
		public ProjectSharedString ProjectSharedString
		{
			get
			{
				if (m_IDProjectSharedString != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectSharedString);
					if (ic is ProjectSharedString)
					{
						return (ProjectSharedString)ic;
					}
					ProjectSharedStrings parent = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectSharedString.ToString().ToUpper() + @"'");
					return parent[m_IDProjectSharedString];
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
					// Null is stored as Guid.Empty, so a later read of the property returns null.
					if (value == null)
					{
						this.m_IDProjectSharedString = System.Guid.Empty;
					}
					else
					{
						// Linking an object from another Root throws with both CosID values before
						// anything is stored.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectSharedString = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDProjectLanguage
		{
			get
			{
				OnAccess();
				return m_IDProjectLanguage;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectLanguage = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves the language the same way as ProjectSharedString, through the cache and then a
		/// ProjectLanguages collection.
		/// </summary>
		public ProjectLanguage ProjectLanguage
		{
			get
			{
				if (m_IDProjectLanguage != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDProjectLanguage);
					if (ic is ProjectLanguage)
					{
						return (ProjectLanguage)ic;
					}
					ProjectLanguages parent = this.Root().Factory.CreateProjectLanguages(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDProjectLanguage.ToString().ToUpper() + @"'");
					return parent[m_IDProjectLanguage];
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
						this.m_IDProjectLanguage = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDProjectLanguage = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Content may be null after a DBNull row or Clear.
		/// </summary>
		public string Content
		{
			get
			{
				OnAccess();
				return m_Content;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Content = value;
					SetChanged();
				}
			}
		}
	}
}
