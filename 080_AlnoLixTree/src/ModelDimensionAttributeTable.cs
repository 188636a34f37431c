using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// <i>Calls for Overrides are displayed in italics:</i> <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.Identification">DataObjectBase.Identification</see>)</i> Gets the identification number of a ModelDimensionAttributeTable <see cref="Guid"/>.
	/// </summary>
	/// <returns>Info of <see cref="Guid"/>. Type: <see cref="Guid"/></returns>
	/// <remarks>Use the metadata repository designer service to 
	/// explore the database table structure.</remarks>
	public class ModelDimensionAttributeTable : DataObjectBase
	{ 
		// ************************ MetaData *************************
		// This section is used to store additional information about the class

		/// <summary>
		/// Name of class
		/// </summary>
		internal const string CLASSNAME = "ModelDimensionAttributeTable";

		/// <summary>
		/// Name of object type
		/// </summary>
		internal const string OBJECT_TYPE = "ModelDimensionAttributeTable";

		/// <summary>
		/// Boolean value that indicates if the object has a sso 
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;

        ///<summary>
		///Name of column ID in the database
		///</summary>
		internal const string MEMBER_ID = "ID";
        ///<summary>
		///Name of column IDModelDimension in the database
		///</summary>
		internal const string MEMBER_IDMODELDIMENSION = "IDModelDimension";
        ///<summary>
		///Name of column IDModelAttributeTable in the database
		///</summary>
		internal const string MEMBER_IDMODELATTRIBUTETABLE = "IDModelAttributeTable";
        ///<summary>
		///Name of column Ordinal in the database
		///</summary>
		internal const string MEMBER_ORDINAL = "Ordinal";
        
        /// <summary>
        /// Struct to remove visibility of MEMBER_IDS from the interface
        /// </summary>
        public static string Property_ID
        {
            // These static names let callers refer to database columns without the internal
            // MEMBER_ constants.
            get { return MEMBER_ID; } // MetaInformation
        }
        /// <summary>
        /// Struct to remove visibility of MEMBER_IDS from the interface
        /// </summary>
        public static string Property_IDModelDimension
        {
            get { return MEMBER_IDMODELDIMENSION; } // MetaInformation
        }
        /// <summary>
        /// Struct to remove visibility of MEMBER_IDS from the interface
        /// </summary>
        public static string Property_IDModelAttributeTable
        {
            get { return MEMBER_IDMODELATTRIBUTETABLE; } // MetaInformation
        }
        /// <summary>
        /// Struct to remove visibility of MEMBER_IDS from the interface
        /// </summary>
        public static string Property_Ordinal
        {
            get { return MEMBER_ORDINAL; } // MetaInformation
        }

		/// <returns>StringCollection containing all the ModelDimensionAttributeTable objects column names</returns>
		/// <remarks>As a metamodel function, this supports generic access to underlying tables and can be used to enumerate all columns of the table</remarks>
		internal override StringCollection DataMembers()
		{	
			// MetaInformation
			return new StringCollection() {MEMBER_ID,MEMBER_IDMODELDIMENSION,MEMBER_IDMODELATTRIBUTETABLE,MEMBER_ORDINAL};   
		}
		// ************************ Constructor *************************
		/// <summary>
		/// Constructor for a new ModelDimensionAttributeTable object
		/// </summary>
		/// <param name="Parent">Reference to the parent object</param>
		/// <param name="ReadOnly">Flag if the data for the ModelDimensionAttributeTable instance are readonly</param>
		protected internal ModelDimensionAttributeTable(DataCollectionBase Parent, bool ReadOnly) : base(Parent,ReadOnly)
		{}

		
		// *********************** Properties *************************
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.Identification">DataObjectBase.Identification</see>)</i> Gets the identification number of a <see cref="ModelDimensionAttributeTable"/>  object.
		/// </summary>
		/// <returns><see cref="Guid"/> containing the ModelDimensionAttributeTable's identification</returns>
		public override System.Guid Identification()
		{
			// Guid.Empty until RefreshMember or the internal setter assigns an ID; the child
			// collection getters return null while it is empty.
			return m_ID;
		}

        /// <summary>
        /// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.Identification">DataObjectBase.Identification</see>)</i> Sets the identification number of the ModelDimensionAttributeTable <see cref="Guid"/>.
        /// </summary>
        /// <returns><see cref="Guid"/> containing the ModelDimensionAttributeTable's identification</returns>
        /// <remarks>This method is internal to prevent manual modification of ID values. To create a new tree element with 
        /// a specific ID, please use Add(id) on a qualified collection object.</remarks>
        internal override void Identification(System.Guid ID)
        {
            this.m_ID = ID;
        }

        /// <summary>
        /// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.IdentificationColumn">DataObjectBase.IdentificationColumn</see>)</i> Gets the name of the database column containing the member IDs.
        /// </summary>
        /// <returns>String value of Type</returns>
        internal override string IdentificationColumn()
        {
            return MEMBER_ID; // MetaInformation
        }
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.IsSsoMember">DataCollectionBase.IsSsoMember</see>)</i> Gets the sso flag of a ModelDimensionAttributeTable member. 
		/// </summary>
		/// <returns>Info of sso flag. By default is true the sso flag.</returns>
		internal override bool IsSsoMember()
		{
			// MetaInformation
			return false;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.MultipleParentType">DataCollectionBase.MultipleParentType</see>)</i> Has the collection a multiple parent type
		/// </summary>
		internal override bool MultipleParentType()
		{
			// MetaInformation
			return true;  
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.IdentificationName">DataCollectionBase.IdentificationName</see>)</i> Gets the name of a <see cref="ModelDimensionAttributeTable"/> <see cref="ModelDimensionAttributeTable"/> object (not necessarily unique as ID is identification).
		/// </summary>
		/// <returns>Info of <see cref="string"/>. String to obtain the name of <see cref="ModelDimensionAttributeTable"/> .</returns>
		public override string IdentificationName()
		{
			// MetaInformation
			return string.Empty; // MetaInformation (this class has no name member); 
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.ObjectType">DataObjectBase.ObjectType</see>)</i> Gets the type of a <see cref="ModelDimensionAttributeTable"/> object (i.e. a localized object type for exceptions)
		/// </summary>
		/// <returns>Info of <see cref="System.String"/> as to obtain the type of this <see cref="ModelDimensionAttributeTable"/> .</returns>
		public override string ObjectType()
		{
			// MetaInformation
			return OBJECT_TYPE;
		}
		/// <summary>
		/// Return the type of a ModelDimensionAttributeTable objects by its metadata type
		/// </summary>
		/// <returns>Info of <see cref="System.String"/> as to obtain the type of this <see cref="ModelDimensionAttributeTable"/> .</returns>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.RefreshCollections">DataObjectBase.RefreshCollections</see>)</i> Called when all child collections should be forcedly updated
		/// </summary>
		protected override void RefreshCollections()
		{
			// if newly created, no child collections can exist, 
			// so simply return
			if(ID == System.Guid.Empty )
				return;
			
			// COLLECTIONS
			if (m_ModelDimensionAttributeTableSteps != null)
				m_ModelDimensionAttributeTableSteps.ForceRefresh();
			// Only collections already loaded are refreshed; ones never accessed stay null and
			// load lazily later.
			if (m_ModelMemberAttributeValues != null)
				m_ModelMemberAttributeValues.ForceRefresh();
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.MakeNameUnique">DataObjectBase.MakeNameUnique</see>)</i> Enforces the name to generate a unique name
		/// </summary>
		/// <returns>Boolean value that indicates if the name should generate an unique name </returns>
		protected override bool MakeNameUnique()
		{
			// MetaInformation
			return false;
		}

		// MEMBER VARIABLES 
		private System.Guid	m_ID;
        /// <summary>
        /// Foreign keys are kept as Guids and resolved to objects only on access through the
        /// navigation properties.
        /// </summary>
        private System.Guid m_IDModelDimension;
        private System.Guid m_IDModelAttributeTable;
        private Int32 m_Ordinal;
        private ModelDimensionAttributeTableSteps m_ModelDimensionAttributeTableSteps;
        private ModelMemberAttributeValues m_ModelMemberAttributeValues;
      
		// ******************** Initialization and Refresh ***********************
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.Clear">DataObjectBase.Clear</see>)</i> Resets the members to default data 
		/// </summary>
		protected internal override void Clear()
		{
            // Child collections are dropped, so the next access reloads them from the database.
            base.Clear();
            this.m_IDModelDimension = System.Guid.Empty;
            this.m_IDModelAttributeTable = System.Guid.Empty;
            this.m_Ordinal = 0;
            this.m_ModelDimensionAttributeTableSteps = null;
            this.m_ModelMemberAttributeValues = null;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.SupportLazyLoading">DataObjectBase.SupportLazyLoading</see>)</i> Returns wether lazyloading is support or not
		/// </summary>
		/// <returns>Always false, lazyloading is not supported by this class</returns>
		internal override bool SupportLazyLoading()
		{
			// Returning false means every column is read in RefreshMember; LoadLazy has nothing to
			// do.
			return false;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.RefreshMember">DataObjectBase.RefreshMember</see>)</i> Auto-generater function to refresh the object data from a dataset
		/// </summary>
		/// <param name="dr">datarow contains the information to populate the members of objects</param>
		/// <remarks>As a metamodel function, this supports generic refresh of giving objects - only needed when sso is not enabled!</remarks>
		internal override void RefreshMember( System.Data.DataRow dr)
		{
			// Standard members
            m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			// Data members
            m_IDModelDimension = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDMODELDIMENSION].ToString());
            // The link columns go through DWConvertion.ToGuid, while Ordinal uses Convert.ToInt32,
            // which throws on DBNull.
            m_IDModelAttributeTable = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDMODELATTRIBUTETABLE].ToString());
            // Ordinal must be a non-null integer column in the row.
            m_Ordinal = Convert.ToInt32(dr[MEMBER_ORDINAL]);
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.UpdateMember">DataObjectBase.UpdateMember</see>)</i> Auto-generated method to update the dataset from the current object - only used if sso disabled!
		/// </summary>
		/// <param name="dt">Datatable contains a dataset</param>
		/// <param name="arr">array contains the objects to update to the database</param>
		/// <remarks>As a metamodel function, this supports generic update of giving objects - only needed when sso is not enabled!</remarks>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Standard members
			// Data members
	        arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
	        // Values are placed by column name via IndexOf, so the array layout follows the
	        // DataTable and not the declaration order.
	        arr[dt.Columns.IndexOf(MEMBER_IDMODELDIMENSION)] = m_IDModelDimension;
	        arr[dt.Columns.IndexOf(MEMBER_IDMODELATTRIBUTETABLE)] = m_IDModelAttributeTable;
	        arr[dt.Columns.IndexOf(MEMBER_ORDINAL)] = m_Ordinal;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.UpdateMemberFinished">DataObjectBase.UpdateMemberFinished</see>)</i> Post-generated method (in updating the-dataset)
		/// </summary>
		/// <remarks>As a metamodel function, this supports generic update of giving objects - only needed when sso is not enabled!</remarks>
		protected override void UpdateMemberFinished()
		{
			// Standard members
			// Data members
            // none
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.LoadLazy">DataObjectBase.LoadLazy</see>)</i> Loads the lazymembers of the Member (kind of heterogenous class, different for each class)
		/// </summary>
		/// <param name="dr">dataset with values</param>
		/// <param name="refresh">Is the primary </param>
		protected override void LoadLazy(System.Data.DataRow dr ,bool refresh)
		{
			// The body is empty because this class has no lazy members.
			if ( this.IsValid == false )
            {
			}

        }
		
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.FreeUnchangedLazyProperties">DataObjectBase.FreeUnchangedLazyProperties()</see>)</i> Frees all the unchanged lazy members
		/// </summary>
		/// <param name="recursive">lazymembers belonging to a container collection? </param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// COLLECTIONS
			 if(recursive)
			 {
				// Unloaded collections are skipped so freeing does not force a database load.
				if (this.m_ModelDimensionAttributeTableSteps != null) 
					m_ModelDimensionAttributeTableSteps.UnloadLazyProperties(true);
				if (this.m_ModelMemberAttributeValues != null) 
					m_ModelMemberAttributeValues.UnloadLazyProperties(true);
			 }
		}

		// ********************** CheckRights and Update ************************
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataObjectBase.UpdateWithChildCollections">DataObjectBase.UpdateWithChildCollections()</see>)</i> Control function to update all data
		/// </summary>
		/// <returns>bool true if it could update the ModelDimensionAttributeTable or false if it could not</returns>
		/// <remarks>Should only be called by metamodel functions to update all changes to object and all child collections</remarks>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if( IsValid )
			{
			    // This object is saved before its children, so child rows that refer to its ID
			    // find it stored; its own parents must already be saved.
			    if (IsCheckedout || IsNew) // update myself, hope parents are already updated, or I will fail
			    {
				    if(!Update(throwException))
						return false;
			    }
			    // Member attribute values are written before the steps; the first failure stops
			    // the walk and returns false, leaving later children unsaved.
			    if ( recursive && this.m_ModelMemberAttributeValues != null && !m_ModelMemberAttributeValues.UpdateChilds(recursive,throwException) )
						return false;
			    if ( recursive && this.m_ModelDimensionAttributeTableSteps != null && !m_ModelDimensionAttributeTableSteps.UpdateChilds(recursive,throwException) )
						return false;
    		}
            // An object that is not valid counts as success without saving anything.
            return true;
		}

		// ******************** Data Members ***********************
		/// <summary>
		/// Identification Guid - primary key (stored in ID)
		/// </summary>
		/// <remarks>Read access to get the Guid member of a ModelDimensionAttributeTable object..</remarks>
		public System.Guid ID
		{
			 get
			 {
				return m_ID;
			 }
		}      
		/// <summary>
		/// Standard .Net parent property to navigate to the parent collection
		/// </summary>
		/// <remarks>Read-only reference to the parent and of ModelDimensionAttributeTable object's member.</remarks>
		public ModelDimensionAttributeTables Parent
		{
			get
			{
				OnAccess();
				return (ModelDimensionAttributeTables) m_Parent;
			}
		}

		/// <summary>
		/// Navigational property to access historical data of objects
		/// </summary>
		/// <remarks>Read-only reference to the historical object</remarks>
		public ModelDimensionAttributeTableHistories History
		{
			get
			{
                // Each access builds a new history collection through the factory; keep the result
                // to avoid repeated loads.
                return this.Root().Factory.CreateModelDimensionAttributeTableHistories(this.Root(),this);
			}
		}
        // MEMBERS
        /// <summary>
        /// .Net Property to set the ModelDimensionID Guid
        /// </summary>
        /// <remarks> Read access to set/get the ModelDimensionID Guid member of a ModelDimensionAttributeTable object..</remarks>
        public System.Guid ModelDimensionID
        {
            get
            {
                return m_IDModelDimension;
            }
            // The internal setter skips CanChange and SetChanged, so a change made here is not
            // marked for saving.
            internal set
            {
                m_IDModelDimension = value;
            }
        }
        /// <summary>
		/// reference property by the linked <see cref="ModelDimension"/> object's Guid
		/// </summary>
		/// <remarks>Read-write reference to the linked <see cref="ModelDimension"/> object's Guid of <see cref="ModelDimensionAttributeTable"/>.</remarks>
         public ModelDimension ModelDimension
         {
			 get
			 {
                 if (this.m_IDModelDimension != System.Guid.Empty)
                 {
					// The root cache is tried first; only on a miss, or a cached object of another
					// type, is a one-row collection loaded by ID.
					ITreeBase data = this.Root().Cache.GetObject(m_IDModelDimension);
					if(data is ModelDimension) 
						return (ModelDimension) data;
					ModelDimensions coll = this.Root().Factory.CreateModelDimensions(null,this.IsReadOnly);
                    // The Guid is written in upper case inside the where clause, so the stored IDs
                    // are expected to match that text form.
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDModelDimension.ToString().ToUpper() + "'");
                    // With IndexerThrowsException off, a dimension missing from the database gives
                    // null here.
                    return coll[m_IDModelDimension];
                }
                else
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ModelDimension");
			 }
			 set
			 {
				 // A setter may refresh the object first, so the value written is applied over
				 // current data.
				 if(this.Root().AllowSetterToRefreshMember) OnAccess();
				 if(CanChange(true))
				 {
					if(value != null)
					{
						// Objects from two different roots cannot be linked; the root check keeps
						// all IDs within one model tree.
						if(this.Root() == value.Root())
							m_IDModelDimension = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID,value.Root().CosID); 
					}
					else
						throw new DWCoreEmptyArgumentException("ModelDimension");
                    // Reached only after a valid assignment, since both failure branches throw
                    // first.
                    SetChanged();
				}
			}

		}   
        // MEMBERS
        /// <summary>
        /// .Net Property to set the ModelAttributeTableID Guid
        /// </summary>
        /// <remarks> Read access to set/get the ModelAttributeTableID Guid member of a ModelDimensionAttributeTable object..</remarks>
        public System.Guid ModelAttributeTableID
        {
            get
            {
                return m_IDModelAttributeTable;
            }
            internal set
            {
                m_IDModelAttributeTable = value;
            }
        }
        /// <summary>
		/// reference property by the linked <see cref="ModelAttributeTable"/> object's Guid
		/// </summary>
		/// <remarks>Read-write reference to the linked <see cref="ModelAttributeTable"/> object's Guid of <see cref="ModelDimensionAttributeTable"/>.</remarks>
         public ModelAttributeTable ModelAttributeTable
         {
			 get
			 {
                 if (this.m_IDModelAttributeTable != System.Guid.Empty)
                 {
					ITreeBase data = this.Root().Cache.GetObject(m_IDModelAttributeTable);
					if(data is ModelAttributeTable) 
						return (ModelAttributeTable) data;
					ModelAttributeTables coll = this.Root().Factory.CreateModelAttributeTables(null,this.IsReadOnly);
                    // Same cache-then-query lookup as for ModelDimension, with the upper-case Guid
                    // in the filter.
                    coll.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDModelAttributeTable.ToString().ToUpper() + "'");
                    return coll[m_IDModelAttributeTable];
                }
                else
                    throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ModelAttributeTable");
			 }
			 set
			 {
				 if(this.Root().AllowSetterToRefreshMember) OnAccess();
				 if(CanChange(true))
				 {
					if(value != null)
					{
						if(this.Root() == value.Root())
							m_IDModelAttributeTable = value.Identification();
						else
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,ObjectType(),this.Root().CosID,value.Root().CosID); 
					}
					else
						throw new DWCoreEmptyArgumentException("ModelAttributeTable");
                    SetChanged();
				}
			}

		}   
		/// <summary>
		/// Read-write property to set the Ordinal Int32
		/// </summary>
		/// <remarks> Read access to set/get the Ordinal Int32 member of a ModelDimensionAttributeTable object..</remarks>
        public System.Int32 Ordinal
        {
            get
            {
                // Unlike the ID getters, this one calls OnAccess, so reading Ordinal can trigger a
                // refresh.
                OnAccess();
                return m_Ordinal;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember) OnAccess();
                // When CanChange refuses, the value is silently dropped.
                if(CanChange(true))
                {
                    m_Ordinal = value;
                    SetChanged();
                }
            }

        }
        // Collections
        /// <summary>
        /// .Net Property to access contained <see cref="ModelDimensionAttributeTableSteps"/> objects of <see cref="ModelDimensionAttributeTable"/> object.
        /// </summary>
        /// <remarks>
        /// The 1:m relationship between both is defined by a direct reference from <see cref="ModelDimensionAttributeTableSteps"/> to <see cref="ModelDimensionAttributeTable"/>. To enumerate all <see cref="ModelDimensionAttributeTableSteps"/>, use foreach on the 
        ///  collection returned by this property.
        /// </remarks>
        public ModelDimensionAttributeTableSteps ModelDimensionAttributeTableSteps
        {
            get
            {
                // A new object with an empty ID gets null here, not an empty collection.
                if (m_ModelDimensionAttributeTableSteps == null && this.Identification() != System.Guid.Empty)
                {
                    m_ModelDimensionAttributeTableSteps = this.Root().Factory.CreateModelDimensionAttributeTableSteps(this, this.IsReadOnly);
					// The filter column is spelled IDModelDimensionAttributTable, as the table
					// names it. The second argument passes false for new objects, which have no
					// stored children.
					m_ModelDimensionAttributeTableSteps.Init(DataObjectBase.WC_PREFIX + "IDModelDimensionAttributTable='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_ModelDimensionAttributeTableSteps;
            }
        }
        /// <summary>
        /// .Net Property to access contained <see cref="ModelMemberAttributeValues"/> objects of <see cref="ModelDimensionAttributeTable"/> object.
        /// </summary>
        /// <remarks>
        /// The 1:m relationship between both is defined by a direct reference from <see cref="ModelMemberAttributeValues"/> to <see cref="ModelDimensionAttributeTable"/>. To enumerate all <see cref="ModelMemberAttributeValues"/>, use foreach on the 
        ///  collection returned by this property.
        /// </remarks>
        public ModelMemberAttributeValues ModelMemberAttributeValues
        {
            get
            {
                if (m_ModelMemberAttributeValues == null && this.Identification() != System.Guid.Empty)
                {
                    m_ModelMemberAttributeValues = this.Root().Factory.CreateModelMemberAttributeValues(this, this.IsReadOnly);
					// Uses the same foreign key column and new-object rule as the steps
					// collection.
					m_ModelMemberAttributeValues.Init(DataObjectBase.WC_PREFIX + "IDModelDimensionAttributTable='" + Identification().ToString().ToUpper() + "'", !IsNew);
                }
                return m_ModelMemberAttributeValues;
            }
        }
    }
}
