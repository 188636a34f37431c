/*
 * Maps one database row that joins a model attribute, a model member and a dimension attribute
 * table to a single string Value. Each of the three references is stored as a GUID. A plain ID
 * property reads and writes that GUID without change tracking. An object property resolves the
 * GUID through the root cache, or else through a query by ID, and its setter accepts only a
 * non-null object from the same root. RefreshMember and UpdateMember copy the five columns between
 * a DataRow and an array placed by column name. The object has no child collections, so saving and
 * unloading cover only its own row.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;

namespace AlnoLix.Tree
{
	public class ModelMemberAttributeValue:  DataObjectBase
	{
		#region consts
		internal const string CLASSNAME = "ModelMemberAttributeValue";
		internal const string OBJECT_TYPE = "ModelMemberAttributeValue";
		internal const Boolean OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELATTRIBUTE = "IDModelAttribute";
		internal const string MEMBER_IDMODELMEMBER = "IDModelMember";
		internal const string MEMBER_IDMODELDIMENSIONATTRIBUTTABLE = "IDModelDimensionAttributTable";
		internal const string MEMBER_VALUE = "Value";
		#endregion

		#region new filter properties
		#region Filter properties
		static public string Property_ID { get { return MEMBER_ID; } }
		static public string Property_IDModelAttribute { get { return MEMBER_IDMODELATTRIBUTE; } }
		static public string Property_IDModelMember { get { return MEMBER_IDMODELMEMBER; } }
		static public string Property_IDModelDimensionAttributTable { get { return MEMBER_IDMODELDIMENSIONATTRIBUTTABLE; } }
		static public string Property_Value { get { return MEMBER_VALUE; } }
		#endregion



		#endregion

		#region DataObjectBase bearbeiten
		private Guid m_ID= Guid.Empty;
		private Guid m_IDModelAttribute = Guid.Empty;
		private Guid m_IDModelMember = Guid.Empty;
		private Guid m_IDModelDimensionAttributTable = Guid.Empty;
		/// <summary>
		/// The only nullable column. It stays null when the row holds DBNull.
		/// </summary>
		private string m_Value;
		
		#endregion
	
		#region library implementation
		/// <summary>
		/// These five names are exactly the columns handled by RefreshMember and UpdateMember, and
		/// all three have to be kept in step.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			// the following order must be the same as the order in the create_table script!
			// because the column-index relations should be the same after each database update
			StringCollection colMembers = new StringCollection();
			colMembers.Add(MEMBER_ID);
			colMembers.Add(MEMBER_IDMODELATTRIBUTE);
			colMembers.Add(MEMBER_IDMODELMEMBER);
			colMembers.Add(MEMBER_IDMODELDIMENSIONATTRIBUTTABLE);
			colMembers.Add(MEMBER_VALUE);
			return colMembers;
		}

		protected internal ModelMemberAttributeValue(DataCollectionBase Parent, Boolean ReadOnly):base(Parent, ReadOnly) {}

		#endregion

		#region overridden and misc stuff

		// DataObjectBase Implementation
		public override Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		internal override string IdentificationColumn()
		{
			return ModelMemberAttributeValue.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		internal override Boolean MultipleParentType()
		{
			return true;
		}
		/// <summary>
		/// This type has no name column, so its identification name is always an empty string.
		/// </summary>
		public override string IdentificationName()
		{
			return String.Empty;
		}
		public override string ObjectType()
		{
			return ModelMemberAttributeValue.OBJECT_TYPE;
		}
		static public string ObjectName()
		{
			return ModelMemberAttributeValue.CLASSNAME;
		}
		// ENDE DataObjectBase Implementation


		protected override void RefreshCollections()
		{
			if (ID == Guid.Empty)
			{
				return;
			}
		}
		protected override Boolean MakeNameUnique()
		{
			return false;
		}


		// custom cache implementation
		protected internal override void Clear()
		{
			// m_ID is not reset, so the object keeps its key after being cleared.
			base.Clear();

			this.m_IDModelAttribute = Guid.Empty;
			this.m_IDModelMember= Guid.Empty;
			this.m_IDModelDimensionAttributTable= Guid.Empty;
			m_Value = null;
		}
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		/// All four GUID columns are converted from their string form through DWConvertion.ToGuid.
		/// Only Value is checked for DBNull.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[ModelMemberAttributeValue.MEMBER_ID].ToString());
			this.m_IDModelAttribute = DWConvertion.ToGuid(dr[ModelMemberAttributeValue.MEMBER_IDMODELATTRIBUTE].ToString());
			this.m_IDModelMember= DWConvertion.ToGuid(dr[ModelMemberAttributeValue.MEMBER_IDMODELMEMBER].ToString());
			this.m_IDModelDimensionAttributTable= DWConvertion.ToGuid(dr[ModelMemberAttributeValue.MEMBER_IDMODELDIMENSIONATTRIBUTTABLE].ToString());

			if (!(dr[ModelMemberAttributeValue.MEMBER_VALUE] is DBNull))
				m_Value = (string)dr[ModelMemberAttributeValue.MEMBER_VALUE];
			else
				m_Value = null;
		}
		/// <summary>
		/// Slots are chosen by each column's index in dt, not by their order in DataMembers. A
		/// column missing from dt gives index -1, and the write then fails.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(ModelMemberAttributeValue.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(ModelMemberAttributeValue.MEMBER_IDMODELATTRIBUTE)] = m_IDModelAttribute;
			arr[dt.Columns.IndexOf(ModelMemberAttributeValue.MEMBER_IDMODELMEMBER)] = m_IDModelMember;
			arr[dt.Columns.IndexOf(ModelMemberAttributeValue.MEMBER_IDMODELDIMENSIONATTRIBUTTABLE)] = m_IDModelDimensionAttributTable;
			arr[dt.Columns.IndexOf(ModelMemberAttributeValue.MEMBER_VALUE)] = m_Value;

		}
		protected override void UpdateMemberFinished()
		{
		}

		// lazy loading Implementation:
		protected override void LoadLazy(DataRow dr, Boolean refresh)
		{
			if (!IsValid) return;	// if object was deleted!
		}
		protected override void FreeUnchangedLazyProperties(Boolean recursive)
		{
		}

		/// <summary>
		/// Saves only when the object is valid and either checked out or new. Because there are no
		/// children, recursive has no effect.
		/// </summary>
		internal override Boolean UpdateWithChildCollections(Boolean recursive, Boolean throwException)
		{
			if (IsValid)		// if object was deleted!
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return false;
				}
			}
			return true;
			// no child collections
		}
		#endregion

		#region Member properties
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		public ModelMemberAttributeValues Parent
		{
			get
			{
				OnAccess();
				return (ModelMemberAttributeValues)m_Parent;
			}
		}

		public ModelMemberAttributeValueHistories History
		{
			get
			{
				// Builds a new history collection on every read.
				return this.Root().Factory.CreateModelMemberAttributeValueHistories(this.Root(), this);
			} 
		}

		public Guid ModelAttributeID
		{
			get
			{
				return m_IDModelAttribute;
			}
			// Assigns directly: it skips CanChange and does not call SetChanged, so the change is
			// not marked.
			internal set
			{
				m_IDModelAttribute = value;
			}
		}
		
		public ModelAttribute ModelAttribute
		{
			// Unlike ModelImportExport.ModelTable, an empty ID throws EmptyMemberPropertyException
			// here instead of returning null. A cache hit of the right type is returned directly.
			// Otherwise a parentless collection is queried by the upper-case ID and indexed by it.
			get
			{
				if (m_IDModelAttribute != Guid.Empty)
				{
					ITreeBase o = Root().Cache.GetObject(m_IDModelAttribute);
					if (o is ModelAttribute)
						return (ModelAttribute) o;

					ModelAttributes cols = this.Root().Factory.CreateModelAttributes(null, this.IsReadOnly);
					cols.Init(WC_PREFIX + "ID='" + m_IDModelAttribute.ToString().ToUpper() + "'");
					return cols[m_IDModelAttribute];
				}
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ModelAttribute");
			}
			set
			{
				// The checks run in this order: CanChange(true) first, then a null value throws
				// DWCoreEmptyArgumentException, then an object from a different root throws
				// InconsistentMemberPropertyException naming both CosIDs. SetChanged runs only
				// after the ID has been stored.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
							m_IDModelAttribute = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
						throw new DWCoreEmptyArgumentException("ModelAttribute");

					SetChanged();
				}
			}
		}

		public Guid ModelMemberID
		{
			get
			{
				return m_IDModelMember;
			}
			// Like ModelAttributeID, this writes the field without CanChange or SetChanged.
			internal set
			{
				m_IDModelMember = value;
			}
		}
		
		/// <summary>
		/// Resolves in the same way as ModelAttribute: an empty ID throws, then the cache is tried,
		/// then a query by ID.
		/// </summary>
		public ModelMember ModelMember
		{
			get
			{
				if (m_IDModelMember != Guid.Empty)
				{
					ITreeBase o = Root().Cache.GetObject(m_IDModelMember);
					if (o is ModelMember)
						return (ModelMember) o;

					ModelMembers cols = this.Root().Factory.CreateModelMembers(null, this.IsReadOnly);
					cols.Init(WC_PREFIX + "ID='" + m_IDModelMember.ToString().ToUpper() + "'");
					return cols[m_IDModelMember];
				}
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ModelMember");
			}
			set
			{
				// Same guards as the ModelAttribute setter: the value must be non-null and must
				// share this object's root.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
							m_IDModelMember = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
						throw new DWCoreEmptyArgumentException("ModelMember");

					SetChanged();
				}
			}
		}

		public Guid ModelDimensionAttributeTableID
		{
			get
			{
				return m_IDModelDimensionAttributTable;
			}
			// Direct write with no change tracking, as for the other two ID properties.
			internal set
			{
				m_IDModelDimensionAttributTable = value;
			}
		}
		
		/// <summary>
		/// Same resolution as ModelAttribute, using the dimension attribute table ID and its own
		/// collection type.
		/// </summary>
		public ModelDimensionAttributeTable ModelDimensionAttributeTable
		{
			get
			{
				if (m_IDModelDimensionAttributTable != Guid.Empty)
				{
					ITreeBase o = Root().Cache.GetObject(m_IDModelDimensionAttributTable);
					if (o is ModelDimensionAttributeTable)
						return (ModelDimensionAttributeTable) o;

					ModelDimensionAttributeTables cols = this.Root().Factory.CreateModelDimensionAttributeTables(null, this.IsReadOnly);
					cols.Init(WC_PREFIX + "ID='" + m_IDModelDimensionAttributTable.ToString().ToUpper() + "'");
					return cols[m_IDModelDimensionAttributTable];
				}
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ModelDimensionAttributeTable");
			}
			set
			{
				// Same checks as the other reference setters before the ID is stored and the
				// object is marked changed.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
							m_IDModelDimensionAttributTable = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
					}
					else
						throw new DWCoreEmptyArgumentException("ModelDimensionAttributeTable");

					SetChanged();
				}
			}
		}

		public String Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				// A null value is accepted here and stored as is.
				if (CanChange(true))
				{
					m_Value = value;
					SetChanged();
				}
			}
		}

		#endregion
	}

}
