/*
 * Represents one link between a model cube and a model dimension, holding that link's ordinal and
 * two flags, and moves these values between data rows and private fields under the DataObjectBase
 * framework. RefreshMember copies a DataRow into the fields, and UpdateMember writes the same
 * fields back into a row array by column name; DataMembers lists the six column names both rely
 * on. The ModelCube and ModelDimension getters turn a stored ID into an object, trying the root
 * cache first and then a collection filtered on that ID. Setters go through CanChange and
 * SetChanged, so edits are tracked before UpdateWithChildCollections saves them.
 */
using System;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.SSOAuthentication;

namespace AlnoLix.Tree 
{
	public class ModelCubeDimension : DataObjectBase
	{
		#region constants
		internal const string CLASSNAME = "ModelCubeDimension";
		internal const string OBJECT_TYPE = "ModelCubeDimension";
		/// <summary>
		/// IsSsoMember returns this constant, so the object never reports itself as an SSO member.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// DataMembers, RefreshMember and UpdateMember all use these column names, so renaming one
		/// changes the column that all three read and write.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELCUBE = "IDModelCube";
		internal const string MEMBER_IDMODELDIMENSION = "IDModelDimension";
		internal const string MEMBER_ORDINAL = "Ordinal";
		internal const string MEMBER_ISMEASURE = "IsMeasure";
		internal const string MEMBER_OMITFORCELLNOTES = "OmitForCellNotes";
		#endregion

		#region public properties
		/// <summary>
		/// These static getters expose the column names, so callers can refer to columns without an
		/// instance.
		/// </summary>
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		public static string Property_IDModelCube
		{
			get
			{
				return MEMBER_IDMODELCUBE;
			}
		}
		public static string Property_IDModelDimension
		{
			get
			{
				return MEMBER_IDMODELDIMENSION;
			}
		}
		public static string Property_Ordinal
		{
			get
			{
				return MEMBER_ORDINAL;
			}
		}
		public static string Property_IsMeasure
		{
			get
			{
				return MEMBER_ISMEASURE;
			}
		}
		public static string Property_OmitForCellNotes
		{
			get
			{
				return MEMBER_OMITFORCELLNOTES;
			}
		}
		#endregion	
		#region private and protected members
        /// <summary>
        /// Builds a new collection on every call, in the same order as the fields below.
        /// </summary>
        internal override System.Collections.Specialized.StringCollection DataMembers()
        {
			return new System.Collections.Specialized.StringCollection() {
				MEMBER_ID
				,MEMBER_IDMODELCUBE
				,MEMBER_IDMODELDIMENSION
				,MEMBER_ORDINAL
				,MEMBER_ISMEASURE
				,MEMBER_OMITFORCELLNOTES
			};
        }
		/// <summary>
		/// These fields are filled by RefreshMember or the setters, and every one except m_ID is
		/// reset by Clear.
		/// </summary>
		private System.Guid m_ID;
		private System.Guid m_IDModelCube;
		private System.Guid m_IDModelDimension;
		private System.Int32 m_Ordinal;
		private System.Boolean m_IsMeasure;
		private System.Boolean m_OmitForCellNotes;
		#endregion
		#region construction/destruction
		protected internal ModelCubeDimension(DataCollectionBase Parent,
			bool ReadOnly):
			base(Parent,
			ReadOnly)
		{}
		#endregion
		#region access method
		public override System.Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}
		internal override string IdentificationColumn()
		{return MEMBER_ID;}
		internal override bool IsSsoMember()
		{return OBJECTGROUP_SSO ;}
		internal override bool MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// The object has no name column, so it reports an empty name, and MakeNameUnique below
		/// returns false.
		/// </summary>
		public override string IdentificationName()
		{
			return string.Empty;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		#endregion
		#region protected methods
		protected override void RefreshCollections()
		{
			if (ID != Guid.Empty)
			{
			}
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		protected internal override void Clear()
		{
			// The base state is cleared first, then every field except m_ID goes back to
			// Guid.Empty, 0 or false, so the object keeps its identity through a reset.
			base.Clear();
			// clear old values
			m_IDModelCube = System.Guid.Empty; 
			m_IDModelDimension = System.Guid.Empty; 
			m_Ordinal = 0; 
			m_IsMeasure = false; 
			m_OmitForCellNotes = false; 
		}
		/// <summary>
		/// Returns false, and RefreshMember reads all six columns at once.
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// The Guid columns are converted through their string form; a DBNull Ordinal makes
		/// Convert.ToInt32 throw InvalidCastException.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModelCube = DWConvertion.ToGuid(dr[MEMBER_IDMODELCUBE].ToString());
			m_IDModelDimension = DWConvertion.ToGuid(dr[MEMBER_IDMODELDIMENSION].ToString());
			m_Ordinal = Convert.ToInt32(dr[MEMBER_ORDINAL]);
			m_IsMeasure = DWConvertion.ToBoolean(dr[MEMBER_ISMEASURE]);
			m_OmitForCellNotes = DWConvertion.ToBoolean(dr[MEMBER_OMITFORCELLNOTES]);
		}
		/// <summary>
		/// Each value goes to the index of its column found by name, so arr must match dt's column
		/// layout; a missing column gives IndexOf -1 and the assignment throws
		/// IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELCUBE)] = m_IDModelCube;
			arr[dt.Columns.IndexOf(MEMBER_IDMODELDIMENSION)] = m_IDModelDimension;
			arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
			arr[dt.Columns.IndexOf(MEMBER_ISMEASURE)] = m_IsMeasure;
			arr[dt.Columns.IndexOf(MEMBER_OMITFORCELLNOTES)] = m_OmitForCellNotes;
		}
		protected override void UpdateMemberFinished()
		{
		}
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
			}
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{}
		/// <summary>
		/// The object has no child collections, so only it is saved, and only when valid and either
		/// checked out or new; the method returns false only if Update fails, and true when nothing
		/// needed saving.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive,
			bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		#endregion
		#region public methods
		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		public ModelCubeDimensions Parent
		{
			get
			{
				// OnAccess runs before the stored parent is cast to ModelCubeDimensions.
				this.OnAccess();
				return (ModelCubeDimensions)m_Parent;
			}
		}
		public ModelCubeDimensionHistories History
		{
			get
			{
				// Asks the factory for a new histories collection on each read.
				return this.Root().Factory.CreateModelCubeDimensionHistories(this.Root(), this);
			}
		}
		#endregion

		#region access methods
		#region members
		/// <summary>
		/// The internal setter writes the ID directly and skips CanChange and SetChanged, so the
		/// object is not marked as changed.
		/// </summary>
		public System.Guid ModelCubeID
		{
			get
			{
				return m_IDModelCube;
			}
			internal set
			{
				m_IDModelCube = value;
			}
		}
		public ModelCube ModelCube
		{
			get
			{
				// An empty ID throws EmptyMemberPropertyException. Otherwise a cached ModelCube is
				// returned; if none is cached, a ModelCubes collection with no parent and the same
				// read-only flag loads the filter WC_PREFIX + "ID='" + upper-case Guid + "'". Its
				// Guid indexer then gives the cube, or gives null or throws according to
				// IndexerThrowsException.
				if (m_IDModelCube != Guid.Empty)
				{
					ITreeBase member = this.Root().Cache.GetObject(m_IDModelCube);
					if(member is ModelCube)
					{
						return (ModelCube)member;
					}
					AlnoLix.Tree.ModelCubes coll = this.Root().Factory.CreateModelCubes(null, this.IsReadOnly);
					coll.Init(WC_PREFIX+"ID='"+m_IDModelCube.ToString().ToUpper()+"'");
					return coll[m_IDModelCube];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "ModelCube");
				}
			}
			set
			{
				// The refresh runs before the change check, so any reload happens before the new
				// ID is assigned.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// A null value throws DWCoreEmptyArgumentException, and a cube from another
					// root throws InconsistentMemberPropertyException carrying both CosIDs.
					// SetChanged runs only after an ID has been stored.
					if (value!=null)
					{
						if (this.Root() == value.Root())
						{
							m_IDModelCube = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ModelCube");
					}
					SetChanged();
				}
			}
		}
		public System.Guid ModelDimensionID
		{
			get
			{
				return m_IDModelDimension;
			}
			internal set
			{
				m_IDModelDimension = value;
			}
		}
		public ModelDimension ModelDimension
		{
			get
			{
				// Resolves the dimension the same way ModelCube does: an empty ID throws, then the
				// cache is tried, then a one-ID filtered ModelDimensions collection.
				if (m_IDModelDimension != Guid.Empty)
				{
					ITreeBase member = this.Root().Cache.GetObject(m_IDModelDimension);
					if(member is ModelDimension)
					{
						return (ModelDimension)member;
					}
					AlnoLix.Tree.ModelDimensions coll = this.Root().Factory.CreateModelDimensions(null, this.IsReadOnly);
					coll.Init(WC_PREFIX+"ID='"+m_IDModelDimension.ToString().ToUpper()+"'");
					return coll[m_IDModelDimension];
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), this.Identification(), "ModelDimension");
				}
			}
			set
			{
				// The setter follows ModelCube's rules: optional refresh, CanChange, null and
				// cross-root checks, then SetChanged.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value!=null)
					{
						if (this.Root() == value.Root())
						{
							m_IDModelDimension = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ModelDimension");
					}
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Any Int32 is accepted; no range or uniqueness check is made here.
		/// </summary>
		public System.Int32 Ordinal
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
				if (CanChange(true))
				{
					m_Ordinal = value;
					SetChanged();
				}
			}
		}
		public System.Boolean IsMeasure
		{
			get
			{
				OnAccess();
				return m_IsMeasure;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_IsMeasure = value;
					SetChanged();
				}
			}
		}
		public System.Boolean OmitForCellNotes
		{
			get
			{
				OnAccess();
				return m_OmitForCellNotes;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_OmitForCellNotes = value;
					SetChanged();
				}
			}
		}
		#endregion	
		#endregion
	}
}
