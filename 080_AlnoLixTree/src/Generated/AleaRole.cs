// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>AleaRole</c> represents a AleaRole.
	/// </summary>
	public partial class AleaRole : DataObjectBase
	{
		/// <summary>
		/// ObjectName reports CLASSNAME while ObjectType reports OBJECT_TYPE; the two strings
		/// differ, so code matching on object type must compare against OBJECT_TYPE, not the class
		/// name.
		/// </summary>
		internal const string CLASSNAME = "AleaRole";
		internal const string OBJECT_TYPE = "ProjectOrModelRole";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names used by DataMembers, UpdateMember and the Property_ accessors;
		/// RefreshMember reads the same columns through literal strings, so renaming a column means
		/// changing both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDALEA = "IDAlea";

		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		/// <summary>
		/// Starts as an empty string, but Clear sets it to null and RefreshMember stores null for a
		/// DBNull column, so readers of Name and IdentificationName must allow null.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		private Guid m_IDAlea;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDProjectOrModel
		{
			get { return MEMBER_IDPROJECTORMODEL; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_IDAlea
		{
			get { return MEMBER_IDALEA; }
		}

		/// <summary>
		/// Builds a new collection on each call, listing the five columns in the order the fields
		/// are declared.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDPROJECTORMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDALEA};
		}

		protected internal AleaRole(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// base.Clear runs first, then every member except m_ID is reset, so a cleared role keeps
		/// its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProjectOrModel = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_IDAlea = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_IDAlea = DWConvertion.ToGuid(dr["IDAlea"]);
		}

		/// <summary>
		/// Each field is written at its column's index in dt; if dt lacks one of the five columns,
		/// IndexOf returns -1 and writing arr[-1] throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDALEA)] = m_IDAlea;
		}

		/// <summary>
		/// Update is called only when the object is valid and is either checked out or new, and
		/// false comes back only when that Update fails; an invalid object returns true with
		/// nothing written.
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
			// Unlike the other getters, ID does not call OnAccess and returns the field as it
			// stands.
			get
			{
				return m_ID;
			}
		}

		public AleaRoles Parent
		{
			get
			{
				OnAccess();
				// A direct cast: a parent of another collection type throws InvalidCastException,
				// and a null parent comes back as null.
				return (AleaRoles)(m_Parent);
			}
		}

		public AleaRoleHistories History
		{
			get
			{
				// Each read goes through Factory.CreateAleaRoleHistories; this class keeps no
				// reference to the result.
				return this.Root().Factory.CreateAleaRoleHistories(this.Root(), this);
			}
		}

		public Guid IDProjectOrModel
		{
			get
			{
				OnAccess();
				return m_IDProjectOrModel;
			}
			set
			{
				// With AllowSetterToRefreshMember set, OnAccess runs before the change; when
				// CanChange(true) is false the new value is dropped without an exception and
				// SetChanged is not called.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDProjectOrModel = value;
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

		public Guid IDAlea
		{
			get
			{
				OnAccess();
				return m_IDAlea;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDAlea = value;
					SetChanged();
				}
			}
		}

		public Alea Alea
		{
			get
			{
				// Guid.Empty means no link and yields null. Otherwise the Root cache is tried; on
				// a miss, or when the cached object is not an Alea, a parentless Aleas collection
				// with this object's read-only flag is filtered on the upper-case ID string and
				// indexed by the Guid.
				if (m_IDAlea != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDAlea);
					if (ic is Alea)
					{
						return (Alea)ic;
					}
					Aleas parent = this.Root().Factory.CreateAleas(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDAlea.ToString().ToUpper() + @"'");
					return parent[m_IDAlea];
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
					// Null clears the link to Guid.Empty; a value from another Root throws
					// InconsistentMemberPropertyException carrying both CosIDs; otherwise the
					// value's Identification is stored.
					if (value == null)
					{
						this.m_IDAlea = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDAlea = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
