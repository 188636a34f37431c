// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelMember</c> represents a ModelMember.
	/// </summary>
	public partial class ModelMember : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE share one text, served by ObjectName and ObjectType.
		/// </summary>
		internal const string CLASSNAME = "ModelMember";
		internal const string OBJECT_TYPE = "ModelMember";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These six column names are shared by DataMembers, UpdateMember and the literals read in
		/// RefreshMember.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELDIMENSION = "IDModelDimension";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_TYPE = "Type";

		private Guid m_ID;
		private Guid m_IDModelDimension;
		/// <summary>
		/// The name is empty at construction, but null after Clear or a DBNull refresh.
		/// </summary>
		private string m_Name = "";
		private string m_Description;
		/// <summary>
		/// Ordinal is 0 both when it was never set and when the column held DBNull.
		/// </summary>
		private int m_Ordinal;
		private string m_Type;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelDimension
		{
			get { return MEMBER_IDMODELDIMENSION; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		public static string Property_Type
		{
			get { return MEMBER_TYPE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELDIMENSION, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_ORDINAL, MEMBER_TYPE};
		}

		protected internal ModelMember(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The base Clear runs first. Then every field but m_ID is reset, leaving Ordinal at 0 and
		/// Type at null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelDimension = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_Ordinal = default(int);
			m_Type = default(string);
		}

		/// <summary>
		/// DBNull handling differs by field type: Name, Description and Type become null, Ordinal
		/// becomes 0, and the two Guid columns go through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelDimension = DWConvertion.ToGuid(dr["IDModelDimension"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			this.m_Type = dr["Type"] is DBNull ? null : dr["Type"].ToString();
		}

		/// <summary>
		/// Each of the six columns must exist in dt, since a missing one gives index -1 and the
		/// write throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELDIMENSION)] = m_IDModelDimension;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_TYPE)] = m_Type;
		}

		/// <summary>
		/// Update runs only for a valid object that is checked out or new. Any other object returns
		/// true without writing.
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
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// After OnAccess, the parent is cast to ModelMembers; null passes through, and another
		/// type throws InvalidCastException.
		/// </summary>
		public ModelMembers Parent
		{
			get
			{
				OnAccess();
				return (ModelMembers)(m_Parent);
			}
		}

		/// <summary>
		/// Each read asks the factory for a new history collection tied to the root and this
		/// member.
		/// </summary>
		public ModelMemberHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelMemberHistories(this.Root(), this);
			}
		}

		public Guid IDModelDimension
		{
			get
			{
				OnAccess();
				return m_IDModelDimension;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelDimension = value;
					SetChanged();
				}
			}
		}

		public ModelDimension ModelDimension
		{
			get
			{
				// An empty m_IDModelDimension means no dimension, and null is returned.
				if (m_IDModelDimension != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelDimension);
					if (ic is ModelDimension)
					{
						return (ModelDimension)ic;
					}
					// When the cache has no ModelDimension for the Guid, a parentless
					// ModelDimensions collection is loaded. It is filtered on the upper-cased ID
					// and indexed by the Guid.
					ModelDimensions parent = this.Root().Factory.CreateModelDimensions(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelDimension.ToString().ToUpper() + @"'");
					return parent[m_IDModelDimension];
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
						this.m_IDModelDimension = System.Guid.Empty;
					}
					else
					{
						// A dimension from another root throws InconsistentMemberPropertyException
						// before m_IDModelDimension changes.
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelDimension = value.Identification();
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

		/// <summary>
		/// Any int is accepted. Nothing in this class enforces an order among sibling members or
		/// makes the values unique.
		/// </summary>
		public int Ordinal
		{
			get
			{
				OnAccess();
				return m_Ordinal;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_Ordinal = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Type is a free string, with no check against a fixed set of values.
		/// </summary>
		public string Type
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

		public ModelMemberAttributeValues ModelMemberAttributeValues
		{
			get
			{
				// The collection stays null while this member has no ID, for example before one is
				// assigned.
				ModelMemberAttributeValues collection = null;
				if (Identification() != System.Guid.Empty)
				{
					// Each read builds a new collection parented to this member. It is filtered on
					// IDModelMember equal to the upper-cased ID. The second Init argument is
					// !IsNew, which is true for stored members and false for new ones.
					collection = this.Root().Factory.CreateModelMemberAttributeValues(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelMember='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
