// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelDimensionStep</c> represents a ModelDimensionStep.
	/// </summary>
	public partial class ModelDimensionStep : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE hold the same text. The instance method ObjectType returns
		/// OBJECT_TYPE and the static ObjectName returns CLASSNAME.
		/// </summary>
		internal const string CLASSNAME = "ModelDimensionStep";
		internal const string OBJECT_TYPE = "ModelDimensionStep";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// These column names feed both the DataMembers list and the column positions looked up in
		/// UpdateMember, so each must match a column of the data table.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELDIMENSION = "IDModelDimension";

		private Guid m_ID;
		private Guid m_IDModelDimension;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModelDimension
		{
			get { return MEMBER_IDMODELDIMENSION; }
		}

		/// <summary>
		/// Builds a new collection on every call that lists the two persisted columns, ID and
		/// IDModelDimension.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODELDIMENSION};
		}

		protected internal ModelDimensionStep(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// The type has no name column, so the identification name is the ID's text. OnAccess runs
		/// before that text is read.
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
		/// Resets only IDModelDimension after base.Clear; m_ID is left as it is, so the object
		/// keeps its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModelDimension = default(Guid);
		}

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModelDimension = DWConvertion.ToGuid(dr["IDModelDimension"]);
		}

		/// <summary>
		/// Puts each member at the index of its named column in dt. If a column is missing, IndexOf
		/// gives -1 and the array assignment throws.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELDIMENSION)] = m_IDModelDimension;
		}

		/// <summary>
		/// Calls Update only when the object is valid and is either checked out or new. It returns
		/// false only when that Update fails; every other path returns true without saving.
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
		/// Unlike the other getters, ID reads the field without calling OnAccess first.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ModelDimensionSteps Parent
		{
			get
			{
				OnAccess();
				return (ModelDimensionSteps)(m_Parent);
			}
		}

		public Guid IDModelDimension
		{
			get
			{
				OnAccess();
				return m_IDModelDimension;
			}
			// OnAccess runs only when the Root allows setters to refresh members. The value is
			// stored and marked changed only when CanChange(true) returns true; otherwise it is
			// not stored.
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

		/// <summary>
		/// Returns null for an empty IDModelDimension. Otherwise it first asks the Root's cache for
		/// that ID. If the cached object is not a ModelDimension, it builds a ModelDimensions
		/// collection filtered by WC_PREFIX plus ID='&lt;upper-case Guid&gt;' and returns the entry
		/// under that ID.
		/// </summary>
		public ModelDimension ModelDimension
		{
			get
			{
				if (m_IDModelDimension != System.Guid.Empty)
				{
					AlnoLix.Tree.ITreeBase ic = this.Root().Cache.GetObject(m_IDModelDimension);
					if (ic is ModelDimension)
					{
						return (ModelDimension)ic;
					}
					// The lookup collection has a null parent and takes this object's read-only
					// flag.
					ModelDimensions parent = this.Root().Factory.CreateModelDimensions(null, this.IsReadOnly);
					parent.Init(WC_PREFIX + @"ID='" + m_IDModelDimension.ToString().ToUpper() + @"'");
					return parent[m_IDModelDimension];
				}
				return null;
			}
			// A null value clears the reference to Guid.Empty. A ModelDimension from a different
			// Root throws InconsistentMemberPropertyException, carrying both CosID values. Any
			// other value stores only its Identification.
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
						if (value.Root() != this.Root())
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						this.m_IDModelDimension = value.Identification();
					}
					SetChanged();
				}
			}
		}
	}
}
