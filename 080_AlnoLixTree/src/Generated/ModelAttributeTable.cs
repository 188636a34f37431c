// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelAttributeTable</c> represents a ModelAttributeTable.
	/// </summary>
	public partial class ModelAttributeTable : DataObjectBase
	{
		internal const string CLASSNAME = "ModelAttributeTable";
		internal const string OBJECT_TYPE = "ModelAttributeTable";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_DESCRIPTION = "Description";

		private Guid m_ID;
		/// <summary>
		/// m_Name starts as an empty string, but Clear and a DBNull column in RefreshMember both
		/// set it to null. Name and IdentificationName can therefore return null.
		/// </summary>
		private string m_Name = "";
		private Guid m_IDModel;
		private string m_Description;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_IDModel
		{
			get { return MEMBER_IDMODEL; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		/// <summary>
		/// Builds a new collection on every call, listing the four column names in the same order
		/// as the fields. Its order and contents must match the columns that RefreshMember and
		/// UpdateMember use.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_NAME, MEMBER_IDMODEL, MEMBER_DESCRIPTION};
		}

		protected internal ModelAttributeTable(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Reports that objects of this type can have more than one kind of parent. MakeNameUnique
		/// below returns false, so no uniqueness step is asked for on Name.
		/// </summary>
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
		/// Resets every data member except m_ID, so a cleared object keeps its identity. Name
		/// becomes null here, not the empty string the field started with.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_Name = default(string);
			m_IDModel = default(Guid);
			m_Description = default(string);
		}

		/// <summary>
		/// Reads the columns by literal names that match the MEMBER_ constants. The Guid columns go
		/// through DWConvertion.ToGuid. A DBNull Name or Description becomes null.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
		}

		/// <summary>
		/// Each field goes into the slot at its column's position in dt. If dt lacks a column,
		/// IndexOf returns -1 and the array write throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
		}

		/// <summary>
		/// Returns false only when Update(throwException) reports failure. An invalid object, or
		/// one that is neither checked out nor new, writes nothing and returns true.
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
		/// Returns m_ID directly, without the OnAccess call that the other getters make first.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ModelAttributeTables Parent
		{
			get
			{
				OnAccess();
				return (ModelAttributeTables)(m_Parent);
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
				// OnAccess runs first only when the root allows setters to refresh members. If
				// CanChange(true) returns false, the field keeps its value and SetChanged is not
				// called.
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

		public Guid IDModel
		{
			get
			{
				OnAccess();
				return m_IDModel;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IDModel = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Reads m_IDModel without OnAccess. It first looks in the root cache. On a miss, it loads
		/// a Models collection filtered on ID and indexes it by the Guid. For example, an ID a1b2…
		/// enters the filter upper-cased as ID='A1B2…'.
		/// </summary>
		public Model Model
		{
			get
			{
				if (m_IDModel != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModel);
					if (ic is Model)
					{
						return (Model)ic;
					}
					Models parent = this.Root().Factory.CreateModels(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModel.ToString().ToUpper() + @"'");
					return parent[m_IDModel];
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
					// A null model clears the link to Guid.Empty. A model from a different Root
					// throws InconsistentMemberPropertyException before any field or change flag
					// is touched.
					if (value == null)
					{
						this.m_IDModel = System.Guid.Empty;
					}
					else
					{
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModel = value.Identification();
					}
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
		/// Returns null while this object has no ID. Otherwise, each read calls the factory and
		/// Init again with a filter on IDModelAttributeTable. The second Init argument is false
		/// while the object is still new.
		/// </summary>
		public ModelAttributeTableMaps ModelAttributeTableMaps
		{
			get
			{
				ModelAttributeTableMaps collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelAttributeTableMaps(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelAttributeTable='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Follows the same steps as ModelAttributeTableMaps, filtering
		/// ModelDimensionAttributeTables on the same IDModelAttributeTable column and upper-cased
		/// ID.
		/// </summary>
		public ModelDimensionAttributeTables ModelDimensionAttributeTables
		{
			get
			{
				ModelDimensionAttributeTables collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelDimensionAttributeTables(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelAttributeTable='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
