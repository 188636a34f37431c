// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelMemberRelation</c> represents a ModelMemberRelation.
	/// </summary>
	public partial class ModelMemberRelation : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME is what ObjectName() returns and OBJECT_TYPE is what ObjectType() returns.
		/// OBJECTGROUP_SSO is the value IsSsoMember reports, and here it is false.
		/// </summary>
		internal const string CLASSNAME = "ModelMemberRelation";
		internal const string OBJECT_TYPE = "ModelMemberRelation";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// UpdateMember uses these strings as column names in the DataTable. RefreshMember spells
		/// the same names out as literals, so renaming a column means changing it in both places.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_PARENTMEMBER = "ParentMember";
		internal const string MEMBER_CHILDMEMBER = "ChildMember";
		internal const string MEMBER_WEIGHT = "Weight";
		internal const string MEMBER_ORDINAL = "Ordinal";

		private Guid m_ID;
		private Guid m_ParentMember;
		private Guid m_ChildMember;
		private double m_Weight;
		private int m_Ordinal;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_ParentMember
		{
			get { return MEMBER_PARENTMEMBER; }
		}

		public static string Property_ChildMember
		{
			get { return MEMBER_CHILDMEMBER; }
		}

		public static string Property_Weight
		{
			get { return MEMBER_WEIGHT; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		/// <summary>
		/// Builds a new collection of the five column names, in declaration order, on every call.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_PARENTMEMBER, MEMBER_CHILDMEMBER, MEMBER_WEIGHT, MEMBER_ORDINAL};
		}

		protected internal ModelMemberRelation(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Calls OnAccess before formatting the Guid key. Identification() does not make that call
		/// and returns m_ID directly.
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
		/// Only the payload fields are reset here. m_ID is left alone, so the object keeps its
		/// identity after clearing.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_ParentMember = default(Guid);
			m_ChildMember = default(Guid);
			m_Weight = default(double);
			m_Ordinal = default(int);
		}

		/// <summary>
		/// A DBNull Weight or Ordinal becomes 0, so a stored null reads the same as a stored zero.
		/// Convert.ToInt32 rounds a fractional value to the nearest even integer, so 2.5 becomes 2.
		/// It throws OverflowException for values outside the int range.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_ParentMember = DWConvertion.ToGuid(dr["ParentMember"]);
			this.m_ChildMember = DWConvertion.ToGuid(dr["ChildMember"]);
			this.m_Weight = dr["Weight"] is DBNull ? 0.0 : Convert.ToDouble(dr["Weight"]);
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
		}

		/// <summary>
		/// DataColumnCollection.IndexOf returns -1 for a missing column, and writing at index -1
		/// throws IndexOutOfRangeException. The table must therefore hold all five columns, though
		/// their order does not matter.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_PARENTMEMBER)] = m_ParentMember;
			arr[dt.Columns.IndexOf(MEMBER_CHILDMEMBER)] = m_ChildMember;
			arr[dt.Columns.IndexOf(MEMBER_WEIGHT)] = m_Weight;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
		}

		/// <summary>
		/// Only an object that is valid and is either checked out or new gets written. Every other
		/// case reports success without touching the database, so false comes only from a failed
		/// Update.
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
		/// Returns the field without calling OnAccess, unlike the other getters.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ModelMemberRelations Parent
		{
			get
			{
				OnAccess();
				return (ModelMemberRelations)(m_Parent);
			}
		}

		/// <summary>
		/// Each read calls the factory again with this object's root and this object. The result is
		/// not kept on this object.
		/// </summary>
		public ModelMemberRelationHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelMemberRelationHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// Resolves the stored Guid to an object. Empty gives null, and a ModelMember already in
		/// the root cache is returned directly. Otherwise a new ModelMembers collection is loaded
		/// with a filter on that ID: a Guid printed as ab12cd34-... gives WC_PREFIX followed by
		/// ID='AB12CD34-...'.
		/// </summary>
		public ModelMember ParentMember
		{
			get
			{
				if (m_ParentMember != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_ParentMember);
					if (ic is ModelMember)
					{
						return (ModelMember)ic;
					}
					ModelMembers parent = this.Root().Factory.CreateModelMembers(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_ParentMember.ToString().ToUpper() + @"'");
					return parent[m_ParentMember];
				}
				return null;
			}
			// Stores only the referenced object's ID. Null stores Guid.Empty, and an object under
			// a different Root throws InconsistentMemberPropertyException before the field
			// changes.
			set
			{
				// OnAccess runs before the change only when the Root allows it. Otherwise the
				// field is written without that call.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// When CanChange returns false, the new value is dropped and SetChanged is not
				// called.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_ParentMember = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_ParentMember = value.Identification();
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Held as a raw Guid with no object lookup, unlike ParentMember, so any Guid is accepted,
		/// including Empty.
		/// </summary>
		public Guid ChildMember
		{
			get
			{
				OnAccess();
				return m_ChildMember;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_ChildMember = value;
					SetChanged();
				}
			}
		}

		public double Weight
		{
			get
			{
				OnAccess();
				return m_Weight;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					// SetChanged runs even when the new weight equals the old one.
					this.m_Weight = value;
					SetChanged();
				}
			}
		}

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
	}
}
