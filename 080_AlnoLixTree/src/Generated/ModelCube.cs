// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Class <c>ModelCube</c> represents a ModelCube.
	/// </summary>
	public partial class ModelCube : DataObjectBase
	{
		/// <summary>
		/// CLASSNAME feeds ObjectName and OBJECT_TYPE feeds ObjectType; both hold the same text.
		/// </summary>
		internal const string CLASSNAME = "ModelCube";
		internal const string OBJECT_TYPE = "ModelCube";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_USEZEROOUT = "UseZeroOut";
		internal const string MEMBER_USEALEAPROTOCOL = "UseAleaProtocol";
		internal const string MEMBER_USEALEATABLERIGHT = "UseAleaTableRight";
		internal const string MEMBER_ISALEADAC = "IsAleaDAC";
		internal const string MEMBER_FACTFILL = "FactFill";

		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Name = "";
		private string m_Description;
		/// <summary>
		/// Each of these five flags starts false. Clear resets them to false, and RefreshMember
		/// maps a DBNull column to false, so a null column and a stored false read back the same.
		/// </summary>
		private bool m_UseZeroOut;
		private bool m_UseAleaProtocol;
		private bool m_UseAleaTableRight;
		private bool m_IsAleaDAC;
		private bool m_FactFill;

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}

		public static string Property_IDModel
		{
			get { return MEMBER_IDMODEL; }
		}

		public static string Property_Name
		{
			get { return MEMBER_NAME; }
		}

		public static string Property_Description
		{
			get { return MEMBER_DESCRIPTION; }
		}

		public static string Property_UseZeroOut
		{
			get { return MEMBER_USEZEROOUT; }
		}

		public static string Property_UseAleaProtocol
		{
			get { return MEMBER_USEALEAPROTOCOL; }
		}

		public static string Property_UseAleaTableRight
		{
			get { return MEMBER_USEALEATABLERIGHT; }
		}

		public static string Property_IsAleaDAC
		{
			get { return MEMBER_ISALEADAC; }
		}

		public static string Property_FactFill
		{
			get { return MEMBER_FACTFILL; }
		}

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// Builds a new collection on each call, listing all nine columns in field order.
			// Adding a field means extending this list, Clear, RefreshMember and UpdateMember
			// together.
			return new System.Collections.Specialized.StringCollection{MEMBER_ID, MEMBER_IDMODEL, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_USEZEROOUT, MEMBER_USEALEAPROTOCOL, MEMBER_USEALEATABLERIGHT, MEMBER_ISALEADAC, MEMBER_FACTFILL};
		}

		protected internal ModelCube(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
		/// Resets all eight data members but keeps m_ID. Name becomes null rather than the empty
		/// string the field started with.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDModel = default(Guid);
			m_Name = default(string);
			m_Description = default(string);
			m_UseZeroOut = default(bool);
			m_UseAleaProtocol = default(bool);
			m_UseAleaTableRight = default(bool);
			m_IsAleaDAC = default(bool);
			m_FactFill = default(bool);
		}

		/// <summary>
		/// The ID and IDModel columns go through DWConvertion.ToGuid. Name and Description become
		/// null for DBNull. Each flag is false for DBNull and otherwise goes through
		/// DWConvertion.ToBoolean.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			this.m_Name = dr["Name"] is DBNull ? null : dr["Name"].ToString();
			this.m_Description = dr["Description"] is DBNull ? null : dr["Description"].ToString();
			this.m_UseZeroOut = dr["UseZeroOut"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseZeroOut"]);
			this.m_UseAleaProtocol = dr["UseAleaProtocol"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseAleaProtocol"]);
			this.m_UseAleaTableRight = dr["UseAleaTableRight"] is DBNull ? false : DWConvertion.ToBoolean(dr["UseAleaTableRight"]);
			this.m_IsAleaDAC = dr["IsAleaDAC"] is DBNull ? false : DWConvertion.ToBoolean(dr["IsAleaDAC"]);
			this.m_FactFill = dr["FactFill"] is DBNull ? false : DWConvertion.ToBoolean(dr["FactFill"]);
		}

		/// <summary>
		/// Each field lands at its column's index in dt. The bools are written as boxed values, and
		/// a column absent from dt makes IndexOf return -1 and the write throw.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_USEZEROOUT)] = m_UseZeroOut;
			arr[dt.Columns.IndexOf(MEMBER_USEALEAPROTOCOL)] = m_UseAleaProtocol;
			arr[dt.Columns.IndexOf(MEMBER_USEALEATABLERIGHT)] = m_UseAleaTableRight;
			arr[dt.Columns.IndexOf(MEMBER_ISALEADAC)] = m_IsAleaDAC;
			arr[dt.Columns.IndexOf(MEMBER_FACTFILL)] = m_FactFill;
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
		/// Returns m_ID without OnAccess, so reading the ID does not go through the access step the
		/// other getters use.
		/// </summary>
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		public ModelCubes Parent
		{
			get
			{
				OnAccess();
				return (ModelCubes)(m_Parent);
			}
		}

		/// <summary>
		/// Calls the factory with the root and this object on every read, without OnAccess. Unlike
		/// the collection properties below, it has no check for an empty ID and never returns null
		/// on that basis.
		/// </summary>
		public ModelCubeHistories History
		{
			get
			{
				return this.Root().Factory.CreateModelCubeHistories(this.Root(), this);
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
		/// Reads m_IDModel without OnAccess and returns null for Guid.Empty. Otherwise it tries the
		/// root cache, then loads a Models collection.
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
					// For example, an IDModel e5f6… is upper-cased into the filter ID='E5F6…', and
					// the collection is then indexed by the same Guid.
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
				// A null model stores Guid.Empty. A model whose Root differs throws
				// InconsistentMemberPropertyException before the field or change flag moves.
				// Otherwise the model's Identification() is stored.
				if (CanChange(true))
				{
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

		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				// All plain setters in this class follow the same steps. OnAccess runs only when
				// the root allows it. The field changes and SetChanged runs only if
				// CanChange(true) returns true; otherwise the old value stays.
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

		public bool UseZeroOut
		{
			get
			{
				OnAccess();
				return m_UseZeroOut;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseZeroOut = value;
					SetChanged();
				}
			}
		}

		public bool UseAleaProtocol
		{
			get
			{
				OnAccess();
				return m_UseAleaProtocol;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseAleaProtocol = value;
					SetChanged();
				}
			}
		}

		public bool UseAleaTableRight
		{
			get
			{
				OnAccess();
				return m_UseAleaTableRight;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_UseAleaTableRight = value;
					SetChanged();
				}
			}
		}

		public bool IsAleaDAC
		{
			get
			{
				OnAccess();
				return m_IsAleaDAC;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_IsAleaDAC = value;
					SetChanged();
				}
			}
		}

		public bool FactFill
		{
			get
			{
				OnAccess();
				return m_FactFill;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if ((CanChange(true)))
				{
					this.m_FactFill = value;
					SetChanged();
				}
			}
		}

		/// <summary>
		/// Returns null while this cube has no ID. Otherwise, each read calls the factory and Init
		/// again, filtering on IDModelCube with the upper-cased ID. The second argument is false
		/// while the cube is new.
		/// </summary>
		public ModelCubeDimensions ModelCubeDimensions
		{
			get
			{
				ModelCubeDimensions collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelCubeDimensions(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelCube='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Same steps as ModelCubeDimensions, with ModelCubeRules filtered on IDModelCube.
		/// </summary>
		public ModelCubeRules ModelCubeRules
		{
			get
			{
				ModelCubeRules collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelCubeRules(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelCube='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Same steps again for ModelCubeSteps. The returned collection is built on each read, so
		/// callers that reuse it should hold on to the instance.
		/// </summary>
		public ModelCubeSteps ModelCubeSteps
		{
			get
			{
				ModelCubeSteps collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelCubeSteps(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelCube='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}

		/// <summary>
		/// Same steps for ModelSubcubes, filtered on the IDModelCube column with this cube's
		/// upper-cased ID.
		/// </summary>
		public ModelSubcubes ModelSubcubes
		{
			get
			{
				ModelSubcubes collection = null;
				if (Identification() != System.Guid.Empty)
				{
					collection = this.Root().Factory.CreateModelSubcubes(this, this.IsReadOnly);
					collection.Init(WC_PREFIX + @"IDModelCube='" + Identification().ToString().ToUpper() + @"'", !IsNew);
				}
				return collection;
			}
		}
	}
}
