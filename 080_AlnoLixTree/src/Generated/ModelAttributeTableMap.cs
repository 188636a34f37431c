// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelAttributeTableMap</c> represents a ModelAttributeTableMap.
	/// </summary>
	public partial class ModelAttributeTableMap : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text. ObjectName returns the first and
		/// ObjectType the second.
		/// </summary>
		internal const string CLASSNAME = "ModelAttributeTableMap";
		internal const string OBJECT_TYPE = "ModelAttributeTableMap";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELATTRIBUTE = "IDModelAttribute";
		/// <summary>
		/// IDModelAttribueTable and IDModelAttributeTable are two separate columns with separate
		/// fields. The ModelAttributeTable property reads and writes only IDModelAttributeTable.
		/// ModelAttributeTable.ModelAttributeTableMaps also filters on IDModelAttributeTable.
		/// </summary>
		internal const string MEMBER_IDMODELATTRIBUETABLE = "IDModelAttribueTable";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_IDMODELATTRIBUTETABLE = "IDModelAttributeTable";

		private Guid m_ID;
		private Guid m_IDModelAttribute;
		private Guid m_IDModelAttribueTable;
		private int m_Ordinal;
		private Guid m_IDModelAttributeTable;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelAttribute
		{
			get { return MEMBER_IDMODELATTRIBUTE; }
		}

		public static string Property_IDModelAttribueTable
		{
			get { return MEMBER_IDMODELATTRIBUETABLE; }
		}

		public static string Property_Ordinal
		{
			get { return MEMBER_ORDINAL; }
		}

		public static string Property_IDModelAttributeTable
		{
			get { return MEMBER_IDMODELATTRIBUTETABLE; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Builds a new collection on each call with the five column names in field order. Both
			// look-alike table columns are included, so both are written back.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELATTRIBUTE, MEMBER_IDMODELATTRIBUETABLE, MEMBER_ORDINAL, MEMBER_IDMODELATTRIBUTETABLE};
		}

		protected internal ModelAttributeTableMap(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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

		/// <summary>
		/// True here. MakeNameUnique below returns false, since this type has no Name member to
		/// keep unique.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		/// This type has no name column, so the identification name is m_ID formatted by
		/// Guid.ToString in its default hyphenated form. OnAccess still runs first.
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
		/// Resets the four data members and leaves m_ID alone. Ordinal returns to 0 and all three
		/// Guid fields return to Guid.Empty.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelAttribute = default(Guid);
			m_IDModelAttribueTable = default(Guid);
			m_Ordinal = default(int);
			m_IDModelAttributeTable = default(Guid);
		}

		/// <summary>
		/// A DBNull Ordinal becomes 0, so after loading a null ordinal cannot be told apart from a
		/// stored 0. Other values go through Convert.ToInt32. Each Guid column goes through
		/// DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelAttribute = DWConvertion.ToGuid(dr["IDModelAttribute"]);
			this.m_IDModelAttribueTable = DWConvertion.ToGuid(dr["IDModelAttribueTable"]);
			this.m_Ordinal = dr["Ordinal"] is DBNull ? 0 : Convert.ToInt32(dr["Ordinal"]);
			this.m_IDModelAttributeTable = DWConvertion.ToGuid(dr["IDModelAttributeTable"]);
		}

		/// <summary>
		/// Writes each field into the slot matching its column's position in dt. A column missing
		/// from dt makes IndexOf return -1, and the write throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELATTRIBUTE)] = m_IDModelAttribute;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELATTRIBUETABLE)] = m_IDModelAttribueTable;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELATTRIBUTETABLE)] = m_IDModelAttributeTable;
		}

		/// <summary>
		/// Returns false only when Update(throwException) fails. An invalid object, or one neither
		/// checked out nor new, writes nothing and returns true.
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
		/// Returns m_ID without calling OnAccess first.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ModelAttributeTableMaps Parent
		{
			get
			{
				OnAccess();
				return (ModelAttributeTableMaps)(m_Parent);
			}
		}

		public Guid IDModelAttribute
		{
			get
			{
				OnAccess();
				return m_IDModelAttribute;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelAttribute = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Reads m_IDModelAttribute without OnAccess. It tries the root cache first. On a miss, it
		/// loads ModelAttributes filtered on the upper-cased ID and indexes the result by that
		/// Guid.
		/// </summary>
		public ModelAttribute ModelAttribute
		{
			get
			{
				if (m_IDModelAttribute != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelAttribute);
					if (ic is ModelAttribute)
					{
						return (ModelAttribute)ic;
					}
					ModelAttributes parent = this.Root().Factory.CreateModelAttributes(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelAttribute.ToString().ToUpper() + @"'");
					return parent[m_IDModelAttribute];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A null value stores Guid.Empty, so the getter then returns null. A
				// ModelAttribute from another Root throws InconsistentMemberPropertyException
				// before anything changes.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelAttribute = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelAttribute = value.Identification();
					}
					SetChanged();
				}
			}
		}

		public Guid IDModelAttribueTable
		{
			get
			{
				OnAccess();
				return m_IDModelAttribueTable;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelAttribueTable = value;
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
				// Any int is accepted; there is no range or duplicate check on Ordinal. If
				// CanChange(true) returns false, the value is dropped and SetChanged is not
				// called.
				if ((CanChange(true)))
				{
					this.m_Ordinal = value;
					SetChanged();
				}
			}
		}

		public Guid IDModelAttributeTable
		{
			get
			{
				OnAccess();
				return m_IDModelAttributeTable;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModelAttributeTable = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Resolves through m_IDModelAttributeTable only; m_IDModelAttribueTable is never read
		/// here. The lookup uses the cache first, then a ModelAttributeTables collection.
		/// </summary>
		public ModelAttributeTable ModelAttributeTable
		{
			get
			{
				if (m_IDModelAttributeTable != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelAttributeTable);
					if (ic is ModelAttributeTable)
					{
						return (ModelAttributeTable)ic;
					}
					ModelAttributeTables parent = this.Root().Factory.CreateModelAttributeTables(null, this.IsReadOnly);
					// For example, an ID c3d4… becomes the filter ID='C3D4…' after the prefix, and
					// the loaded collection is then indexed by the Guid itself.
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelAttributeTable.ToString().ToUpper() + @"'");
					return parent[m_IDModelAttributeTable];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// A null value stores Guid.Empty. A table from another Root throws
				// InconsistentMemberPropertyException. Otherwise the table's Identification() is
				// stored and the object is marked changed.
				if (CanChange(true))
				{
					if (value == null)
					{
						this.m_IDModelAttributeTable = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelAttributeTable = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
