#region Using Directives

using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Specialized;

using AlnoLix;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

#endregion Using Directives

namespace AlnoLix.Tree
{
	/// <summary>
	/// Database object: ModelDimension.
	/// </summary>
	public class ModelDimension
		: DataObjectBase
	{
		#region Properties design/metadata identification constants
		/// <summary>
		/// CLASSNAME and OBJECT_TYPE carry the same string that ObjectType() and ObjectName()
		/// return as literals; changing one without the others makes them disagree.
		/// </summary>
		internal const string CLASSNAME = "ModelDimension";
		internal const string OBJECT_TYPE = "ModelDimension";
		internal const bool OBJECTGROUP_SSO = false;

		// Properties
		internal const string MEMBER_ID = "ID";
		/// <summary>
		/// These strings are the data column names; RefreshMember and UpdateMember index rows by
		/// them, so each must match a column in the underlying table.
		/// </summary>
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_IDDIMENSIONTYPE = "IDDimensionType";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_FLATENTRY = "FlatEntry";
		internal const string MEMBER_USEOFFLINE = "UseOffline";
		internal const string MEMBER_IDDACCUBE = "IDDACCube";
		#endregion Properties design/metadata identification constants

		#region Properties Public String Accessors
		public static string Property_ID { get { return MEMBER_ID; } }
		public static string Property_IDModel { get { return MEMBER_IDMODEL; } }
		public static string Property_IDDimensionType { get { return MEMBER_IDDIMENSIONTYPE; } }
		public static string Property_Name { get { return MEMBER_NAME; } }
		public static string Property_Description { get { return MEMBER_DESCRIPTION; } }
		public static string Property_FlatEntry { get { return MEMBER_FLATENTRY; } }
		public static string Property_UseOffline { get { return MEMBER_USEOFFLINE; } }
		public static string Property_IDDACCube { get { return MEMBER_IDDACCUBE; } }
		#endregion Properties Public String Accessors
 
		#region Internal Member Variables
		private Guid m_ID = Guid.Empty;
		private Guid m_IDModel = Guid.Empty;
		private Guid m_IDDimensionType = Guid.Empty;
		private String m_Name = String.Empty;
		private String m_Description = null;
		private Boolean m_FlatEntry = false;
		private Boolean m_UseOffline = false;
		private Guid m_IDDACCube = Guid.Empty;
		#endregion Internal Member Variables

		#region Members
		/// <summary>
		/// Returns all member variables
		/// </summary>
		/// <returns></returns>
		internal override StringCollection DataMembers()
		{
			// The order here lists every persisted column once; a new property must be added here
			// as well as in RefreshMember, UpdateMember and Clear.
			StringCollection retVal = new StringCollection();

			// properties
			retVal.Add(MEMBER_ID);
			retVal.Add(MEMBER_IDMODEL);
			retVal.Add(MEMBER_IDDIMENSIONTYPE);
			retVal.Add(MEMBER_NAME);
			retVal.Add(MEMBER_DESCRIPTION);
			retVal.Add(MEMBER_FLATENTRY);
			retVal.Add(MEMBER_USEOFFLINE);
			retVal.Add(MEMBER_IDDACCUBE);

			return retVal;
		}
		#endregion Members

		#region Constructors
		/// <summary>
		/// Create a new instance of the ModelDimension class.
		/// </summary>
		/// <param name="Parent">The data object parent of this modeldimension.</param>
		/// <param name="ReadOnly">True if the modeldimension is read-only.</param>
		/// <returns></returns>
		protected internal ModelDimension(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		#endregion Constructors

		#region Identification
		/// <summary>
		/// (override)
		/// </summary>
		/// <returns></returns>
		public override Guid Identification()
		{
			// no OnAccess, pure calc values
			return m_ID;
		}
		/// <summary>
		/// (override)
		/// </summary>
		/// <param name="ID"></param>
		internal override void Identification(Guid ID)
		{
			// no OnAccess, pure calc values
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
		#endregion

		#region IdentificationName
		public override String IdentificationName()
		{
			OnAccess();

			return m_Name;
		}
		#endregion IdentificationName

		#region ObjectType
		/// <summary>
		/// (override)
		/// </summary>
		/// <returns>The object type.</returns>
		public override string ObjectType()
		{
			return "ModelDimension";
		}
		/// <summary>
		/// Named constructor for the ModelDimension object type.
		/// </summary>
		/// <returns>The object type.</returns>
		public static string ObjectName()
		{
			return "ModelDimension";
		}
		#endregion ObjectType

		#region RefreshCollections
		/// <summary>
		/// (override) Auto-generated: The caller forces child data collections to be
		/// updated with data from DB.
		/// </summary>
		protected override void RefreshCollections()
		{
			// A dimension with an empty ID has never been loaded or identified, so its child
			// collections have no key to filter on and are left as they are.
			if( this.ID == Guid.Empty )
				return;	// can't refresh

			// Only collections already created are refreshed; untouched ones stay null and load
			// fresh on first access.
			if( m_ModelMembers != null )
				m_ModelMembers.ForceRefresh();
			if( m_ModelSets != null )
				m_ModelSets.ForceRefresh();
			if( m_ModelDimensionSteps != null )
				m_ModelDimensionSteps.ForceRefresh();
			if( m_ModelDimensionAttributeTables != null )
				m_ModelDimensionAttributeTables.ForceRefresh();
		}
		#endregion RefreshCollections

		#region MakeNameUnique
		/// <summary>
		/// (override)
		/// Auto-generated: Actually does nothing.
		/// </summary>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		#endregion MakeNameUnique

		#region Clear
		/// <summary>
		/// (internal override)
		/// </summary>
		protected internal override void Clear()
		{
			// Base first
			base.Clear();

			// Members
			m_IDModel = Guid.Empty;
			// m_ID is not reset here, which leaves the object's identity in place while its data
			// is wiped.
			m_IDDimensionType = Guid.Empty;
			m_Name = String.Empty;
			m_Description = null;
			m_FlatEntry = false;
			m_UseOffline = false;
			m_IDDACCube = Guid.Empty;

			// Dropping the child collections makes the lazy getters rebuild them from the database
			// on next access.
			m_ModelMembers = null;
			m_ModelSets = null;
			m_ModelDimensionSteps = null;
			m_ModelDimensionAttributeTables = null;
		}
		#endregion Clear

		#region SupportLazyLoading
		/// <summary>
		/// (override)
		/// </summary>
		/// <returns>True if this object supports lazy loading</returns>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		#endregion SupportLazyLoading

		#region Refresh
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ID and IDModel are read without a DBNull check, so both columns must be non-null in
			// every row; Name is cast straight to String and has the same rule.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());

			// Nullable foreign keys map DBNull to Guid.Empty; UpdateMember maps Guid.Empty back to
			// DBNull, so the two stay symmetric.
			if (dr[MEMBER_IDDIMENSIONTYPE] is System.DBNull)
				m_IDDimensionType = Guid.Empty;
			else
				m_IDDimensionType = DWConvertion.ToGuid(dr[MEMBER_IDDIMENSIONTYPE].ToString());

			m_Name = (String)dr[MEMBER_NAME];

			if( dr[MEMBER_DESCRIPTION] is System.DBNull )
				m_Description = null;
			else
				m_Description = (String)dr[MEMBER_DESCRIPTION];

			// FlatEntry and UseOffline go through DWConvertion.ToBoolean rather than a cast so the
			// column's stored type does not have to be exactly bool.
			m_FlatEntry = DWConvertion.ToBoolean(dr[MEMBER_FLATENTRY]);
			m_UseOffline = DWConvertion.ToBoolean(dr[MEMBER_USEOFFLINE]);

			if (dr[MEMBER_IDDACCUBE] is System.DBNull)
				m_IDDACCube = Guid.Empty;
			else
				m_IDDACCube = DWConvertion.ToGuid(dr[MEMBER_IDDACCUBE].ToString());
		}
		#endregion Refresh

		#region UpdateMember
		/// <summary>
		/// (internal override)
		/// </summary>
		/// <param name="dt"></param>
		/// <param name="arr"></param>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value is placed by looking up its column index, so the order of columns in dt
			// does not matter, but every name must exist in it.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;

			// Guid.Empty stands for "no dimension type" and is written as DBNull so the column
			// holds a real null rather than an all-zero key.
			if (m_IDDimensionType == Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDDIMENSIONTYPE)] = System.DBNull.Value; 
			else
				arr[dt.Columns.IndexOf(MEMBER_IDDIMENSIONTYPE)] = m_IDDimensionType;

			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			// Description is written as-is; a null here stays null in the array.
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_FLATENTRY)] = m_FlatEntry;
			arr[dt.Columns.IndexOf(MEMBER_USEOFFLINE)] = m_UseOffline;

			if (m_IDDACCube == Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDDACCUBE)] = System.DBNull.Value; 
			else
				arr[dt.Columns.IndexOf(MEMBER_IDDACCUBE)] = m_IDDACCube;

		}
		/// <summary>
		/// (overloaded)
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			// no-op
		}
		#endregion UpdateMember

		#region LoadLazy
		/// <summary>
		/// (override) No lazy properties; only touches the validity state.
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// Reading IsValid is kept for its side effect on validity state; there are no lazy
			// properties to load.
			bool c = IsValid;
		}
		#endregion LoadLazy

		#region FreeUnchangedLazyProperties
		// 20090127: see base class, do not renew garbage collectable things
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Without recursion nothing is freed, because this object holds no lazy properties of
			// its own.
			if (recursive)
			{
				if (m_ModelMembers != null)
					m_ModelMembers.UnloadLazyProperties(recursive);
				if (m_ModelSets != null)
					m_ModelSets.UnloadLazyProperties(recursive);
				if (m_ModelDimensionSteps != null)
					m_ModelDimensionSteps.UnloadLazyProperties(recursive);
				if (m_ModelDimensionAttributeTables != null)
					m_ModelDimensionAttributeTables.UnloadLazyProperties(recursive);
			}
		}
		#endregion FreeUnchangedLazyProperties

		#region Update
		/// <summary>
		/// (overloaded)
		/// </summary>
		/// <returns>True if update is a success, otherwise False.</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object is skipped entirely and still reports success.
			if (IsValid)
			{
				// Only checked-out or new objects are saved; children are still walked afterwards
				// even when the parent is not saved.
				if( IsCheckedout || IsNew )
				{
					// it is ok to call Update even if not dirty
					if (!Update(throwException))
						return false;
				}
				
				// Children are saved in a fixed order: members, attribute tables, sets, steps; the
				// first failure stops the chain and returns false.
				if( recursive && m_ModelMembers != null && !m_ModelMembers.UpdateChilds(recursive, throwException) ) return false;
				if( recursive && m_ModelDimensionAttributeTables != null && !m_ModelDimensionAttributeTables.UpdateChilds(recursive, throwException) ) return false;
				if( recursive && m_ModelSets != null && !m_ModelSets.UpdateChilds(recursive, throwException) ) return false;
				if( recursive && m_ModelDimensionSteps != null && !m_ModelDimensionSteps.UpdateChilds(recursive, throwException) ) return false;
			}

			return true;
		}
		#endregion Update

		#region Properties Public
		/// <summary>
		/// Identification for Modeldimension - Auto-generated.
		/// </summary>
		public Guid ID { get { return m_ID; } }
		/// <summary>
		/// Return the parent Modeldimensions.
		/// </summary>
		public AlnoLix.Tree.ModelDimensions Parent { get { OnAccess(); return (AlnoLix.Tree.ModelDimensions)m_Parent; } }
		/// <summary>
		/// Get history for this object
		/// </summary>
		public AlnoLix.Tree.ModelDimensionHistories History
		{ 
			get 
			{ 
				// A new history collection is created on every read; nothing is cached.
				return this.Root().Factory.CreateModelDimensionHistories(this.Root(), this); 
			} 
		}
		/// <summary>
		/// Get/Set IDModel.
		/// </summary>
		public Guid IDModel
		{
			get { OnAccess(); return m_IDModel; }
			set 
			{ 
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				// CanChange(true) gates every setter; when it refuses, the value is dropped
				// silently and the object is not marked changed.
				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					m_IDModel = value;
					SetChanged();
				} 
			} 
		}
		/// <summary>
		/// Get Model. Returns null if the child does not exist.
		/// Get will retrieve a single instance from the collection cache.
		/// </summary>
		public AlnoLix.Tree.Model Model
		{
			get
			{
				// The Model getter skips OnAccess, unlike DimensionType and DACCube.
				if (m_IDModel != Guid.Empty)
				{
					// Special, this is a foreign key entity.
					// Redirect to local collection cache which is the
					// responsibility of model to refresh.
					// This also will reduce the number of roundtrips.
					ITreeBase result = this.Root().Cache.GetObject(m_IDModel);
					if (result is AlnoLix.Tree.Model)
						return (AlnoLix.Tree.Model)result;

					// Create a single ref that can be assigned
					AlnoLix.Tree.Models childs = 
						this.Root().Factory.CreateModels(null, IsReadOnly);

					// The ID is upper-cased inside the where clause, so lookups rely on that text
					// form matching how the database compares IDs.
					childs.Init(WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'");

					return childs[m_IDModel];
				}
				return null;
			}
		}
		/// <summary>
		/// Get/Set an EModelDimensionType enumerator.
		/// Calculated from IDModelDimensionType.
		/// UNSET (or IDModelDimensionType is a unknown CustomID) returns the EModelDimensionType.Unknown value.
		/// </summary>
		public AlnoLix.Tree.EModelDimensionType DimensionTypeEnum
		{
			get
			{
				// Find any enumerator having an EnumMetaIdentification attribute with
				// an ID value matching the dimension type of this object

				OnAccess();
				Type t = typeof(AlnoLix.Tree.EModelDimensionType); 
				// Each public enum field is scanned for an EnumMetaIdentificationAttribute whose
				// ID equals the upper-cased type Guid; the first match wins.
				foreach( System.Reflection.FieldInfo info in t.GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public) )
				{
					object[] o = info.GetCustomAttributes(false);
					for( int i = 0; i < o.Length; i++ )
					{	
						// Match
						if( o[i].GetType() == typeof(EnumMetaIdentificationAttribute) &&
							((EnumMetaIdentificationAttribute)o[i]).ID == m_IDDimensionType.ToString().ToUpper() )
						{
							return (AlnoLix.Tree.EModelDimensionType)info.GetValue(info);
						}
					}
				}

				// No such dimension type
				return AlnoLix.Tree.EModelDimensionType.Unknown;
			}

			set
			{
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				// A value with no named field, such as a combined or out-of-range enum value,
				// finds nothing and leaves the stored ID unchanged.
				Type t = value.GetType();
				System.Reflection.FieldInfo field = t.GetField(value.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
				if( field != null && CanChange(true) )
				{
					object[] o = field.GetCustomAttributes(false);
					// Like the other setters, this one changes the ID only when CanChange allows
					// it.
					for( int i = 0; i < o.Length; i++ )
					{	
						// Match
						if( o[i].GetType() == typeof(EnumMetaIdentificationAttribute) )
						{
							// The attribute ID must parse as a Guid or the Guid constructor
							// throws; with several matching attributes the last one wins.
							m_IDDimensionType = new System.Guid( ((EnumMetaIdentificationAttribute)o[i]).ID );
							SetChanged();
						}
					}
				}
			}
		}
		/// <summary>
		/// Get/Set IDDimensionType.
		/// </summary>
		public Guid DimensionTypeID
		{
			get { return m_IDDimensionType; }

			// Internal setters skip OnAccess, CanChange and SetChanged, so values set here are not
			// marked as changes.
			internal set 
			{ 
				// OnAccess() incorrect usage here! In a case of calculating 
				// a member for caching, OnAccess() leads to very severe problems.
				m_IDDimensionType = value; 
			} 
		}
		/// <summary>
		/// Get/Set ModelDimensionType. Returns null if the child does not exist.
		/// Refreshes only if the current value of IDModelDimensionType is incorrect.
		/// </summary>
		public AlnoLix.Tree.ModelDimensionType DimensionType
		{
			get
			{
				OnAccess();

				if (m_IDDimensionType != Guid.Empty)
				{
					// Special, this is a foreign key entity.
					// Redirect to local collection cache which is the
					// responsibility of model to refresh.
					// This also will reduce the number of roundtrips.
					ITreeBase result = this.Root().Cache.GetObject(m_IDDimensionType);
					if (result is AlnoLix.Tree.ModelDimensionType)
						return (AlnoLix.Tree.ModelDimensionType)result;

					// Create a single ref that can be assigned
					AlnoLix.Tree.ModelDimensionTypes childs = 
						this.Root().Factory.CreateModelDimensionTypes(null, IsReadOnly);
					childs.Init(WC_PREFIX + "ID='" + m_IDDimensionType.ToString().ToUpper() + "'");

					return childs[m_IDDimensionType];
				}
				return null;
			}
			set
			{
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				// A value from a different root is stored as Guid.Empty, and the object is still
				// marked changed.
				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					if(value != null)
					{
						// Test if value is in database.
						if( this.Root() == value.Root() )
							m_IDDimensionType = value.Identification();
						else
							m_IDDimensionType = Guid.Empty;
					}
					else
						m_IDDimensionType = Guid.Empty;

					SetChanged();
				} 
			} 
		}
		/// <summary>
		/// Get/Set Name.
		/// </summary>
		public String Name
		{
			get { OnAccess(); return m_Name;	}
			set 
			{ 
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					m_Name = value;
					SetChanged();
				} 
			} 
		}
		/// <summary>
		/// Get/Set Description.
		/// </summary>
		public String Description
		{
			get { OnAccess(); return m_Description;	}
			set 
			{ 
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					m_Description = value;
					SetChanged();
				} 
			} 
		}
		/// <summary>
		/// Get/Set FlatEntry.
		/// </summary>
		public Boolean FlatEntry
		{
			get { OnAccess(); return m_FlatEntry;	}
			set 
			{ 
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					m_FlatEntry = value;
					SetChanged();
				} 
			} 
		}
		/// <summary>
		/// Get/Set UseOffline.
		/// </summary>
		public Boolean UseOffline
		{
			get { OnAccess(); return m_UseOffline;	}
			set 
			{ 
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					m_UseOffline = value;
					SetChanged();
				} 
			} 
		}
		/// <summary>
		/// Get/Set IDDACCube.
		/// </summary>
		public Guid DACCubeID
		{
			get { return m_IDDACCube; }

			internal set 
			{ 
				// OnAccess() incorrect usage here! In a case of calculating 
				// a member for caching, OnAccess() leads to very severe problems.
				m_IDDACCube = value; 
			} 
		}
		/// <summary>
		/// Get/Set ModelCube. Returns null if the child does not exist.
		/// Refreshes only if the current value of IDDACCube is incorrect.
		/// </summary>
		public AlnoLix.Tree.ModelCube DACCube
		{
			get
			{
				OnAccess();

				if (m_IDDACCube != Guid.Empty)
				{
					// Special, this is a foreign key entity.
					// Redirect to local collection cache which is the
					// responsibility of model to refresh.
					// This also will reduce the number of roundtrips.
					ITreeBase result = this.Root().Cache.GetObject(m_IDDACCube);
					if (result is AlnoLix.Tree.ModelCube)
						return (AlnoLix.Tree.ModelCube)result;

					// Create a single ref that can be assigned
					AlnoLix.Tree.ModelCubes childs = 
						this.Root().Factory.CreateModelCubes(null, IsReadOnly);
					childs.Init(WC_PREFIX + "ID='" + m_IDDACCube.ToString().ToUpper() + "'");

					return childs[m_IDDACCube];
				}
				return null;
			}
			set
			{
				// Feedback needed: are we going to recalculate a member or is it a part of calculation?
				if (this.Root().AllowSetterToRefreshMember) OnAccess();

				if (CanChange(true))			
				{
					// Refresh(UseStore()) do never set/reset Parent Object (as set for child collections)
					if(value != null)
					{
						// Test if value is in database.
						if( this.Root() == value.Root() )
							m_IDDACCube = value.Identification();
						else
							m_IDDACCube = Guid.Empty;
					}
					else
						m_IDDACCube = Guid.Empty;

					SetChanged();
				} 
			} 
		}

								
		/// <summary>
		/// The child collections are created on first read and cached in these fields; Clear resets
		/// them to null.
		/// </summary>
		private AlnoLix.Tree.ModelMembers m_ModelMembers = null;
		/// <summary>
		/// Get ModelMembers.
		/// </summary>
		public AlnoLix.Tree.ModelMembers ModelMembers
		{
			get
			{
				if (m_ModelMembers == null)
				{
					// Before an ID is assigned the getter returns null, and keeps doing so until
					// an ID exists.
					if (this.Identification() != Guid.Empty)
					{
						m_ModelMembers = this.Root().Factory.CreateModelMembers(this, IsReadOnly);
						// The second Init argument is false for new objects, because a new
						// dimension has no stored children yet.
						m_ModelMembers.Init(WC_PREFIX + "IDModelDimension='" + Identification().ToString().ToUpper() + "'", (IsNew) ? false : true);
					}
				}
				return m_ModelMembers;
			}
		}
								
		private AlnoLix.Tree.ModelSets m_ModelSets = null;
		/// <summary>
		/// Get ModelSets.
		/// </summary>
		public AlnoLix.Tree.ModelSets ModelSets
		{
			get
			{
				if (m_ModelSets == null)
				{
					if (this.Identification() != Guid.Empty)
					{
						m_ModelSets = this.Root().Factory.CreateModelSets(this, IsReadOnly);
						m_ModelSets.Init(WC_PREFIX + "IDModelDimension='" + Identification().ToString().ToUpper() + "'", (IsNew) ? false : true);
					}
				}
				return m_ModelSets;
			}
		}
								
		private AlnoLix.Tree.ModelDimensionSteps m_ModelDimensionSteps = null;
		/// <summary>
		/// Get ModelDimensionSteps.
		/// </summary>
		public AlnoLix.Tree.ModelDimensionSteps ModelDimensionSteps
		{
			get
			{
				if (m_ModelDimensionSteps == null)
				{
					if (this.Identification() != Guid.Empty)
					{
						m_ModelDimensionSteps = this.Root().Factory.CreateModelDimensionSteps(this, IsReadOnly);
						m_ModelDimensionSteps.Init(WC_PREFIX + "IDModelDimension='" + Identification().ToString().ToUpper() + "'", (IsNew) ? false : true);
					}
				}
				return m_ModelDimensionSteps;
			}
		}
								
		private AlnoLix.Tree.ModelDimensionAttributeTables m_ModelDimensionAttributeTables = null;
		/// <summary>
		/// Get ModelDimensionAttributeTables.
		/// </summary>
		public AlnoLix.Tree.ModelDimensionAttributeTables ModelDimensionAttributeTables
		{
			get
			{
				if (m_ModelDimensionAttributeTables == null)
				{
					if (this.Identification() != Guid.Empty)
					{
						m_ModelDimensionAttributeTables = this.Root().Factory.CreateModelDimensionAttributeTables(this, IsReadOnly);
						m_ModelDimensionAttributeTables.Init(WC_PREFIX + "IDModelDimension='" + Identification().ToString().ToUpper() + "'", (IsNew) ? false : true);
					}
				}
				return m_ModelDimensionAttributeTables;
			}
		}
		#endregion Properties Public
	}//*** class ModelDimension
}
